' Stand-in for the host program's Word report (WordReport): the word processor that fills a template and
' shows, prints or converts it is not here. It keeps the template, the target file and the replacements,
' and records each run in Host.Ran, so the application's code around it runs and can be checked.
Namespace Foxtable

    Public Class WordReport
        Public ReadOnly Property Table As Table
        Public ReadOnly Property Template As String
        Public ReadOnly Property File As String
        ''' <summary>The placeholders replaced in the built document, in order.</summary>
        Public ReadOnly Property Replacements As New List(Of KeyValuePair(Of String, String))

        Public Sub New(ByVal table As Table, ByVal template As String, ByVal file As String)
            Me.Table = table
            Me.Template = template
            Me.File = file
        End Sub

        Public Sub Build()
            Host.Keep("WordReport.Build", Template, File)
        End Sub

        Public Sub BuildOne(ByVal row As Row)
            Host.Keep("WordReport.BuildOne", Template, File, row.Index)
        End Sub

        Public Sub Replace(ByVal find As String, ByVal replacement As String)
            Replacements.Add(New KeyValuePair(Of String, String)(find, replacement))
        End Sub

        Public Sub Show()
            Host.Keep("WordReport.Show", File)
        End Sub

        Public Sub SaveToPDF(ByVal file As String)
            Host.Keep("WordReport.SaveToPDF", file)
        End Sub

        Public Sub Quit()
            Host.Keep("WordReport.Quit")
        End Sub
    End Class

End Namespace
