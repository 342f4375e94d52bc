''' <summary>
''' Tests that run the add-in's NethookMain entry point without a usable licence. Each test checks
''' that Run shows only the expected refusal text from LicenseChecker.ValueNames and that no form
''' stays open.
''' </summary>
Public Class StartTests
    Inherits HostTest

    <Fact>
    Public Sub Run_without_a_licence_file_shows_the_refusal_and_opens_no_window()
        Dim hook As New NethookMain()
        Assert.Equal(Mastercam.App.Types.MCamReturn.NoErrors, hook.Init(0))
        Dim result As Mastercam.App.Types.MCamReturn
        ' Run is called inside the lambda so BoxTexts can collect the message texts it produces.
        ' The array compare demands exactly one box, whose text is ValueNames(1).
        Assert.Equal({LicenseCheck.LicenseChecker.ValueNames(1)}, BoxTexts(Sub() result = hook.Run(0)))
        Assert.Equal(Mastercam.App.Types.MCamReturn.NoErrors, result)
        Assert.Equal(0, Application.OpenForms.Count)
        ' A refused run must not create the extended data file.
        Assert.False(File.Exists(LicenseCheck.LicenseChecker.ExtendedDataPath))
    End Sub
End Class

Public Class LicenceTests
    Inherits HostTest

    <Fact>
    Public Sub A_locked_trial_is_refused_with_its_status_name()
        Using key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(LicenseCheck.LicenseChecker.TrialSubKey, True)
            ' Writing DWord 0 as the status makes the trial count as locked. OpenSubKey returns
            ' Nothing for a missing subkey, so TrialSubKey must already exist.
            key.SetValue(LicenseCheck.LicenseChecker.StatusValueName, 0, Microsoft.Win32.RegistryValueKind.DWord)
        End Using
        Try
            Assert.Equal({LicenseCheck.LicenseChecker.ValueNames(2)}, BoxTexts(Sub() Call New NethookMain().Run(0)))
            Assert.Equal(0, Application.OpenForms.Count)
        Finally
            ' Removes the status value even if an assert fails, so later tests do not see a locked
            ' trial.
            Microsoft.Win32.Registry.CurrentUser.OpenSubKey(LicenseCheck.LicenseChecker.TrialSubKey, True).DeleteValue(LicenseCheck.LicenseChecker.StatusValueName)
        End Try
    End Sub
End Class
