' Stand-in for the host program's start of the application and its sign-in (a plain stand-in: the
' host's part names the user), and for COM object creation (there is no COM: a class of the program
' whose ProgId or full name fits stands in for it).
Imports System.Reflection
Imports System.Runtime.InteropServices

Namespace Foxtable

    ''' <summary>The signed-in user, as the host's login gives it.</summary>
    Public Class UserInfo
        Public Property Name As String
    End Class

    Partial Public Module OO_00oOO
        Public User As New UserInfo

        ''' <summary>Makes the object of a ProgId: a loaded class whose ProgId attribute or full name fits, else
        ''' one from the assembly named as the ProgId's library (e.g. MSScriptControl.dll).</summary>
        Public Function CreateObject(ByVal ProgId As String, Optional ByVal ServerName As String = "") As Object
            Dim fits As Func(Of Assembly, Type) = Function(asm) asm.GetExportedTypes().FirstOrDefault(Function(t) String.Equals(t.FullName, ProgId, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(t.GetCustomAttribute(Of ProgIdAttribute)()?.Value, ProgId, StringComparison.OrdinalIgnoreCase))
            Dim found As Type = AppDomain.CurrentDomain.GetAssemblies().Where(Function(a) Not a.IsDynamic AndAlso Not a.GlobalAssemblyCache).Select(fits).FirstOrDefault(Function(t) t IsNot Nothing)
            Return Activator.CreateInstance(If(found, fits(Assembly.Load(ProgId.Split("."c)(0)))))
        End Function
    End Module

    Partial Public Class Host
        ''' <summary>Opens the application as the host does: loads 024_part (the global code), signs the user in,
        ''' shows the main window with its tab bar and calls the application's open event (ApplicationOpen).</summary>
        Public Shared Sub OpenApplication(ByVal user As String)
            OO_00oOO.User.Name = user
            Dim tabs As New C1.Win.C1Command.C1DockingTab With {.Name = "FormTab", .Dock = System.Windows.Forms.DockStyle.Fill}
            tabs.TabPages.Add(New C1.Win.C1Command.C1DockingTabPage With {.Text = "导航菜单"})
            BaseMainForm.Controls.RemoveByKey("FormTab")
            BaseMainForm.Controls.Add(tabs)
            BaseMainForm.Show()
            LoadPart("024_part")
            Invoke(FindMethod("ApplicationOpen"), New Object() {})
        End Sub
    End Class

End Namespace
