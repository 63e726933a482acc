' Stand-in for the host program's pinyin conversion: each character's Mandarin reading from the Unihan
' database's kMandarin (Debian's unicode-data, read by stubs/Unihan), the first listed, tone marks dropped;
' a character without a reading stays as it is.
Imports System.Text.RegularExpressions

Namespace Foxtable

    Public NotInheritable Class chs2py
        Private Shared ReadOnly Readings As New Lazy(Of Dictionary(Of Char, String))(Function() Unihan.Read("Unihan_Readings.txt.bz2", "kMandarin"))

        ''' <summary>The pinyin of a Chinese character without tone marks (张 → zhang); "" where it has none (so the caller keeps the character).</summary>
        Public Shared Function convert(ByVal c As Char) As String
            Dim reading As String = Nothing
            If Not Readings.Value.TryGetValue(c, reading) Then Return ""
            Return Regex.Replace(reading.Normalize(System.Text.NormalizationForm.FormD), "[\u0300\u0301\u0304\u030C]", "").Normalize()
        End Function
    End Class

    Partial Public Module OO_00oOO
        ''' <summary>The text's pinyin, each reading set apart by spaces (单张a → dan zhang a); characters without one stay as they are.</summary>
        Public Function GetPinYin(ByVal text As String, Optional ByVal mode As Integer = 0) As String
            Dim pinyin As New System.Text.StringBuilder
            Dim afterReading As Boolean = False
            For Each c As Char In text
                Dim reading As String = chs2py.convert(c)
                If pinyin.Length > 0 AndAlso (reading <> "" OrElse afterReading) Then pinyin.Append(" "c)
                pinyin.Append(If(reading = "", c, reading))
                afterReading = reading <> ""
            Next
            Return pinyin.ToString()
        End Function
    End Module

End Namespace
