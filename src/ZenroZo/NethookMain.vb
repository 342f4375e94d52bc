' Mastercam NetHook entry point that shows a tool form only after a license check passes. Init,
' Close and Notify do nothing and return NoErrors. Run also returns NoErrors when the check fails,
' so the host sees no error either way.
Namespace ZenroZo
Public Class NethookMain
    Inherits Mastercam.App.NetHook3App
    ''' <summary>
    ''' An invalid license shows a message, looked up in ValueNames by status code, and returns
    ''' False. A valid license writes the remaining day count to ExtendedDataPath and returns True.
    ''' BinaryWriter.Write(String) stores that count as a length-prefixed ASCII string.
    ''' </summary>
    Public Function ifContinue() As Boolean
        Dim pses As LicenseCheck.LicenseChecker.LicenseState = LicenseCheck.LicenseChecker.GetLicenseStatus()
        If (pses.IsValid = False) Then
            MessageBox.Show(LicenseCheck.LicenseChecker.ValueNames(pses.StatusCode), AppInfo.AppPaths.AssemblyName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return False
        Else
            Using writer As New IO.BinaryWriter(New System.IO.FileInfo(LicenseCheck.LicenseChecker.ExtendedDataPath).OpenWrite(), System.Text.Encoding.ASCII)
                writer.Write(pses.DaysLeft.ToString)
                writer.Close()
            End Using
            Return True
        End If
    End Function
    Public Overloads Overrides Function Init(ByVal param As Integer) As Mastercam.App.Types.MCamReturn

        Return Mastercam.App.Types.MCamReturn.NoErrors

    End Function

    Public Overloads Overrides Function Run(ByVal param As Integer) As Mastercam.App.Types.MCamReturn
        If ifContinue() Then
            Dim toolForm As New Form2
            toolForm.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            ' A Manual start position is needed for Location to take effect; otherwise Windows
            ' chooses the position.
            toolForm.Location = TpWindowLoc.Tp_Point
            ' Show is modeless, so Run returns at once while the form stays open.
            toolForm.Show()
        End If
        Return Mastercam.App.Types.MCamReturn.NoErrors
    End Function

    Public Overloads Overrides Function Close(ByVal param As Integer) As Mastercam.App.Types.MCamReturn

        Return Mastercam.App.Types.MCamReturn.NoErrors
    End Function

    Public Overloads Overrides Function Notify(ByVal e As Mastercam.App.Types.MCamEvent) As Mastercam.App.Types.MCamReturn

        Return Mastercam.App.Types.MCamReturn.NoErrors
    End Function
End Class
End Namespace
