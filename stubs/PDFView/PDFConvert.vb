' Plain stand-in of the PDF page renderer PDFView (PDFView.ConvertPDF.PDFConvert): a renderer is not rebuilt
' here and no served package renders PDF under Mono without a native engine. GetPageFromPDF checks that the
' file is there and gives a blank white page of A4 size at the asked resolution, so the code around it runs.
Namespace PDFView.ConvertPDF

    Public Class PDFConvert
        Public Shared Function GetPageFromPDF(ByVal file As String, ByVal page As Integer, ByVal dpi As Integer, Optional ByVal password As String = "", Optional ByVal rotate As Boolean = False) As System.Drawing.Image
            If Not IO.File.Exists(file) Then Throw New IO.FileNotFoundException("PDF文件不存在", file)
            Dim image As New System.Drawing.Bitmap(CInt(8.27 * dpi), CInt(11.69 * dpi))
            Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(image)
                g.Clear(System.Drawing.Color.White)
            End Using
            Return image
        End Function
    End Class

End Namespace
