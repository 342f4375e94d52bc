''' <summary>
''' Does the CAD host's part for the plug-in: the part file named on the command line becomes the
''' current part, NethookMain is created, Init and Run are called, the message loop runs while a
''' window of the plug-in is open, and Close is called.
''' </summary>
Module Host
    Sub Main(ByVal args As String())
        Mastercam.IO.FileManager.CurrentFileName = System.IO.Path.GetFullPath(args(0))
        Dim hook As New ZenroZo.NethookMain()
        hook.Init(0)
        hook.Run(0)
        If System.Windows.Forms.Application.OpenForms.Count > 0 Then
            System.Windows.Forms.Application.Run(System.Windows.Forms.Application.OpenForms(0))
        End If
        hook.Close(0)
    End Sub
End Module
