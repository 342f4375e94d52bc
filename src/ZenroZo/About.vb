Namespace ZenroZo
''' <summary>
''' The about box: the assembly's name and version.
''' </summary>
Public Class About
    Private Sub About_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Label1.Text = AppInfo.AppPaths.AssemblyName & " " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
    End Sub
End Class
End Namespace
