' Replacement of the COM script control (ProgId MSScriptControl.ScriptControl), which is Windows-only:
' the members the application calls, handing the script to the JavaScript interpreter Jint.
Imports System.Runtime.InteropServices

Namespace MSScriptControl

    <ProgId("MSScriptControl.ScriptControl")>
    Public Class ScriptControl
        ''' <summary>The script language ("JScript"/"JavaScript"; the interpreter runs JavaScript).</summary>
        Public Property Language As String
        Private ReadOnly engine As New Jint.Engine

        ''' <summary>Evaluates the expression and returns its value.</summary>
        Public Function Eval(ByVal expression As String) As Object
            Return engine.Evaluate(expression).ToObject()
        End Function
    End Class

End Namespace
