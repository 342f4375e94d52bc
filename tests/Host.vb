<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test runs as the host would run the plug-in: in a fresh working directory that holds the
''' host's data folder (AppPaths.ConfigRootPath), with the trial key that the installer makes, and
''' with a new current part.
''' </summary>
Public MustInherit Class HostTest
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "nethook-tests", Guid.NewGuid().ToString("N"))
    Protected ReadOnly CurrentPart As String = Path.Combine(Folder, "current.txt")

    Public Const PartText As String = "machine mill" & vbLf & "group 1 0 Machine Group-1" & vbLf & "group 2 1 Rough" & vbLf &
        "op 5 2 1 1 10 0.5 Outside" & vbLf & "op 7 2 3 3 6 0 Holes" & vbLf & "op 9 2 2 2 8 0 Pocket" & vbLf

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Folder, AppPaths.ConfigRootPath))
        Environment.CurrentDirectory = Folder
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey(LicenseCheck.LicenseChecker.TrialSubKey).Close()
        Mastercam.IO.FileManager.CurrentFileName = CurrentPart
        ' A test that opens the window needs a host of version 20 or later.
        Branding.Defaults.DefaultEnabled = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            form.Dispose()
        Next
        Environment.CurrentDirectory = Path.GetTempPath()
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>
    ''' The library in the working folder: "lib" holds two part files, one without operations, and
    ''' two other files; "empty" holds no part file. Gives the path of "lib".
    ''' </summary>
    Protected Function MakeLibrary() As String
        Dim library As String = Path.Combine(AppPaths.GetWorkingDirectory(), "lib")
        Directory.CreateDirectory(library)
        File.WriteAllText(Path.Combine(library, "part.txt"), PartText)
        File.WriteAllText(Path.Combine(library, "blank.txt"), "machine mill" & vbLf)
        File.WriteAllText(Path.Combine(library, "old.txt.bak"), PartText)
        File.WriteAllText(Path.Combine(library, "notes.md"), "")
        Directory.CreateDirectory(Path.Combine(AppPaths.GetWorkingDirectory(), "empty"))
        Return library
    End Function

    Protected Function OpenForm2() As Form2
        Dim form As New Form2()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' Runs the action while a timer hands each modal window that it opens to answer.
    ''' </summary>
    Protected Sub WhileModal(ByVal action As Action, ByVal answer As Action(Of Form))
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each form As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                                           answer(form)
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
    End Sub

    ''' <summary>
    ''' The texts of the message boxes that the action shows, each closed.
    ''' </summary>
    Protected Function BoxTexts(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        WhileModal(action, Sub(box)
                               texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                               box.Close()
                           End Sub)
        Return texts
    End Function

    ''' <summary>
    ''' Runs the action, choosing the folder in the folder dialog that it opens.
    ''' </summary>
    Protected Sub ChoosingFolder(ByVal chosen As String, ByVal action As Action)
        WhileModal(action, Sub(dialog)
                               CType(dialog.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), FolderBrowserDialog).SelectedPath = chosen
                               dialog.DialogResult = DialogResult.OK
                           End Sub)
    End Sub

    Protected Function ListItems(ByVal form As Form2) As String()
        Return form.ListBox1.Items.Cast(Of String)().OrderBy(Function(s) s).ToArray()
    End Function

    Protected Function CurrentPartLines() As String()
        Return File.ReadAllLines(CurrentPart)
    End Function
End Class
