' Plain stand-in for the host program's pinyin conversion: no served package holds a pinyin
' dictionary, and one would outgrow all its callers, so a character has no known pinyin here.
Namespace Foxtable

    Public NotInheritable Class chs2py
        ''' <summary>The pinyin of a Chinese character; "" where it is not known (so the caller keeps the character).</summary>
        Public Shared Function convert(ByVal c As Char) As String
            Return ""
        End Function
    End Class

    Partial Public Module OO_00oOO
        ''' <summary>The text's pinyin: characters without a known pinyin stay as they are.</summary>
        Public Function GetPinYin(ByVal text As String, Optional ByVal mode As Integer = 0) As String
            Return text
        End Function
    End Module

End Namespace
