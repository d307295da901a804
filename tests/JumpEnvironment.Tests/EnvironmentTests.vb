Imports JumpEnvironment

' WinForms needs a display: run under xvfb-run.
<Collection("ApplicationConfig")>
Public Class EnvironmentTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own empty temp folder and
    ''' its own environments file.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub New()
        Directory.CreateDirectory(folder)
        ' The tests in the "ApplicationConfig" collection run one at a time because they share
        ' these process-wide settings. The key is removed first so that it is set fresh to this
        ' instance's folder.
        Dim settings = ApplicationConfig.Config.AppSettings.Settings
        settings.Remove("EnvironmentsFilePath")
        settings.Add("EnvironmentsFilePath", Path.Combine(folder, "Environments.xml"))
    End Sub

    <Fact>
    Public Sub ManagerSavesAndLoadsEnvironmentsThroughTheConfiguredFile()
        Dim env As New JumpEnvironment.Environment("Work", "work", EnvironmentChangeAction.Close)
        env.Applications.Add(New JumpEnvironment.Application("/usr/bin/xclock"))
        ' The environment is saved through one Manager and read back through a new one, so the
        ' check goes through the file and not through memory.
        Call New Manager().SaveEnvironment(env)

        Assert.True(File.Exists(ApplicationConfig.EnvironmentsFilePath))
        Dim loaded = New Manager().Environments.Single()
        Assert.Equal("Work", loaded.Name)
        Assert.Equal("work", loaded.Command)
        Assert.Equal(EnvironmentChangeAction.Close, loaded.ChangeAction)
        Assert.Equal("/usr/bin/xclock", loaded.Applications.Single().FilePath)
        ' The display name comes from the path: "/usr/bin/xclock" gives "xclock".
        Assert.Equal("xclock", loaded.Applications.Single().DisplayName)
    End Sub

    <Fact>
    Public Sub DefaultEnvironmentsFileIsWrittenWhenNoneExists()
        ' This holds only because the constructor pointed the setting at a new, empty folder.
        Assert.False(EnvironmentHelper.EnvironmentsFileExists())
        EnvironmentHelper.CreateDefaultEnvironmentsFile()

        Assert.True(EnvironmentHelper.EnvironmentsFileExists())
        ' The default file holds exactly one environment, with command "malen" and the AskForClose
        ' action.
        Dim env = New Manager().Environments.Single()
        Assert.Equal("malen", env.Command)
        Assert.Equal(EnvironmentChangeAction.AskForClose, env.ChangeAction)
    End Sub

    <Fact>
    Public Sub RecognizedCommandRunsItsEnvironmentsPrograms()
        Dim marker = Path.Combine(folder, "started")
        Dim script = Path.Combine(folder, "program.sh")
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "touch '" & marker & "'" & vbLf)
        ' The script only runs once it has the execute bit; it proves that the program started by
        ' creating the marker file.
        Process.Start("chmod", "+x " & script).WaitForExit()
        Dim env As New JumpEnvironment.Environment("Script", "run script", EnvironmentChangeAction.Nothing)
        env.Applications.Add(New JumpEnvironment.Application(script))
        Dim manager As New Manager()
        manager.SaveEnvironment(env)
        Dim recognized As JumpEnvironment.Environment = Nothing
        AddHandler manager.EnvironmentRecognized, Sub(e) recognized = e

        ' The speech stub reads utterances from Console.In. The first line is not a loaded phrase
        ' and is skipped, and the second line matches the saved command.
        Console.SetIn(New StringReader("something else" & vbLf & "run script" & vbLf))
        manager.StartListening()

        Dim waited = 0
        ' Recognition and the program start happen off the test thread, so this polls at most 101
        ' times at 100 ms each, about 10 seconds.
        Do Until File.Exists(marker) OrElse waited > 100
            Threading.Thread.Sleep(100)
            waited += 1
        Loop
        Assert.True(File.Exists(marker))
        Assert.Same(env, recognized)
        ' The manager must still be listening after it has handled one command.
        Assert.True(manager.IsListening)
    End Sub

    <Fact>
    Public Sub EditorSaveRaisesSaveEnvironmentWithWhatWasTyped()
        Dim editor As New EnvironmentEditor()
        Dim saved As JumpEnvironment.Environment = Nothing
        AddHandler editor.SaveEnvironment, Sub(e) saved = e
        editor.tbName.Text = "Office"
        editor.tbCommand.Text = "office"
        ' rbCloseWindows is expected to map to EnvironmentChangeAction.Close.
        editor.rbCloseWindows.Checked = True
        editor.lbApplications.Items.Add(New JumpEnvironment.Application("/usr/bin/xterm"))

        editor.butSave.PerformClick()

        Assert.NotNull(saved)
        Assert.Equal("Office", saved.Name)
        Assert.Equal("office", saved.Command)
        Assert.Equal(EnvironmentChangeAction.Close, saved.ChangeAction)
        Assert.Equal("/usr/bin/xterm", saved.Applications.Single().FilePath)
    End Sub

    <Fact>
    Public Sub EditorStaysHiddenOnceShownWhenNotOpenedAtStartup()
        Dim settings = ApplicationConfig.Config.AppSettings.Settings
        For Each key In {"AutoStart", "ShowEditorOnStartup"}
            settings.Remove(key)
            settings.Add(key, "False")
        Next
        ' Started from another folder, as by the autostart entry.
        Directory.SetCurrentDirectory(folder)
        Using editor As New EditEnvironment()
            editor.Show()
            ' DoEvents lets the form's load and show handling run, so Visible shows whether the
            ' form hid itself.
            Windows.Forms.Application.DoEvents()

            Assert.False(editor.Visible)
            Assert.NotNull(editor.EnvManager)
        End Using
    End Sub

    <Fact>
    Public Sub AutoStartKeyIsWrittenUnderTheCurrentUser()
        Dim paths = Function()
                        ' CreateSubKey opens the Run key or creates it, and the lambda returns the
                        ' values of all the entries under it.
                        Using run = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
                            Return run.GetValueNames().Select(Function(name) run.GetValue(name)).ToList()
                        End Using
                    End Function
        paths() ' creates the key where it is missing, as it never is on Windows
        ApplicationConfig.AddAutoStartKey()

        ' Adding the autostart entry must put this executable's path among the Run values, and
        ' removing it must take the path away again.
        Assert.Contains(Windows.Forms.Application.ExecutablePath, paths())
        ApplicationConfig.RemoveAutoStartKey()
        Assert.DoesNotContain(Windows.Forms.Application.ExecutablePath, paths())
    End Sub
End Class
