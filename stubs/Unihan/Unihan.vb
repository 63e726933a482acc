' Replacement of Visual Basic's StrConv for the Chinese conversions, which Mono's run-time library does not do
' (PlatformNotSupportedException): SimplifiedChinese and TraditionalChinese map each character through the
' Unihan database's kSimplifiedVariant/kTraditionalVariant (the first listed); every other conversion is VB's own.
' It is in the global namespace, so the parts' StrConv calls reach it by name. Unihan reads the database as
' Debian's unicode-data ships it (bzip2, through SharpZipLib); the host stand-in's pinyin reads kMandarin with it.
Imports ICSharpCode.SharpZipLib.BZip2

Public NotInheritable Class Unihan
    ''' <summary>Each character's first value of the field in the Unihan file (a code point value "U+XXXX" as its text).</summary>
    Public Shared Function Read(ByVal file As String, ByVal field As String) As Dictionary(Of Char, String)
        Dim values As New Dictionary(Of Char, String)
        Using reader As New IO.StreamReader(New BZip2InputStream(IO.File.OpenRead(IO.Path.Combine("/usr/share/unicode", file))))
            Do
                Dim line As String = reader.ReadLine()
                If line Is Nothing Then Exit Do
                Dim cols As String() = line.Split(ControlChars.Tab)
                If cols.Length < 3 OrElse cols(1) <> field Then Continue Do
                Dim code As Integer = Convert.ToInt32(cols(0).Substring(2), 16)
                Dim value As String = cols(2).Split(" "c)(0)
                If value.StartsWith("U+") Then value = Char.ConvertFromUtf32(Convert.ToInt32(value.Substring(2), 16))
                If code <= &HFFFF Then values(ChrW(code)) = value
            Loop
        End Using
        Return values
    End Function
End Class

Public Module StrConvReplacement
    Private ReadOnly Simplified As New Lazy(Of Dictionary(Of Char, String))(Function() Unihan.Read("Unihan_Variants.txt.bz2", "kSimplifiedVariant"))
    Private ReadOnly Traditional As New Lazy(Of Dictionary(Of Char, String))(Function() Unihan.Read("Unihan_Variants.txt.bz2", "kTraditionalVariant"))

    ''' <summary>The text converted as VB's StrConv converts it; the Chinese conversions from the Unihan variants.</summary>
    Public Function StrConv(ByVal str As String, ByVal Conversion As VbStrConv, Optional ByVal LocaleID As Integer = 0) As String
        Dim variants As Lazy(Of Dictionary(Of Char, String))
        If Conversion = VbStrConv.SimplifiedChinese Then
            variants = Simplified
        ElseIf Conversion = VbStrConv.TraditionalChinese Then
            variants = Traditional
        Else
            Return Strings.StrConv(str, Conversion, LocaleID)
        End If
        If str Is Nothing Then Return Nothing
        Dim text As New Text.StringBuilder
        For Each c As Char In str
            Dim v As String = Nothing
            text.Append(If(variants.Value.TryGetValue(c, v), v, c))
        Next
        Return text.ToString()
    End Function
End Module
