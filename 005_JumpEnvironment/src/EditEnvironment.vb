' Runs a tray-based form for editing the environments held by a Manager and for starting and
' stopping its listening. Load creates the Manager and an EnvironmentEditor, places the editor in
' the group box, and routes the editor's save event and the Manager's recognition event back to
' this form. The combo box mirrors Manager.Environments and passes its selection to the editor.
' Saves, deletions and new entries go through the Manager and then rebuild the combo box.
' Double-clicking the tray icon toggles listening, and a recognition stops it. Each state change
' swaps the tray icon and shows a balloon.
Imports JumpEnvironment.JumpEnvironment

Public Class EditEnvironment
    Public EnvManager As Manager
    Public EnvEditor As EnvironmentEditor

    Private Sub EditEnvironment_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Relative paths (the img folder, the environments file) resolve against the working
        ' directory, so it is set to the program folder, also when started automatically.
        IO.Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)

        ' Runs before the Manager is created further down, so an environments file is present by
        ' the time the Manager exists.
        If Not EnvironmentHelper.EnvironmentsFileExists Then
            'Es gibt keine Umgebungs-XML
            EnvironmentHelper.CreateDefaultEnvironmentsFile()
        End If

        Icon = New Drawing.Icon("img\gear.ico")
        NotifyMain.Icon = New Drawing.Icon("img\gears_play.ico")

        AutoStartToolStripMenuItem.Checked = ApplicationConfig.AutoStart
        EditorBeimStartenÖffnenToolStripMenuItem.Checked = ApplicationConfig.ShowEditorOnStartup

        EnvManager = New Manager()
        EnvEditor = New EnvironmentEditor()
        EnvEditor.Location = New Drawing.Point(10, 20)

        gbEnvironment.Controls.Add(EnvEditor)

        AddHandler EnvEditor.SaveEnvironment, AddressOf SaveEnvironment
        AddHandler EnvManager.EnvironmentRecognized, AddressOf EnvironmentRecognized

        ' Must come after EnvEditor is created, because SelectCurrentItem reads its
        ' CurrentEnvironment; at startup that is Nothing, so the first environment is selected and
        ' handed to the editor through SelectedIndexChanged.
        UpdateCombobox()
    End Sub

    ''' <summary>
    ''' Hidden once shown: the form is shown when Load returns, which would undo a hide in Load.
    ''' </summary>
    Private Sub EditEnvironment_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If Not ApplicationConfig.ShowEditorOnStartup Then
            HideWindow()
        End If
    End Sub

    Private Sub UpdateCombobox()
        cbEnvironments.Items.Clear()
        ' The items are the Manager's own Environment objects, so selecting an item and removing
        ' it from Manager.Environments both refer to the same instances.
        cbEnvironments.Items.AddRange(EnvManager.Environments.ToArray())

        SelectCurrentItem()
    End Sub

    Private Sub SelectFirstItem()
        If cbEnvironments.Items.Count > 0 Then
            cbEnvironments.SelectedIndex = 0
        End If
    End Sub

    Private Sub SelectCurrentItem()
        If Not EnvEditor.CurrentEnvironment Is Nothing Then
            cbEnvironments.SelectedItem = EnvEditor.CurrentEnvironment
        Else
            SelectFirstItem()
        End If
    End Sub

    ''' <summary>
    ''' Public and matching the editor's SaveEnvironment event, which Load wires here; the combo box
    ''' is rebuilt afterwards so new or renamed environments show up.
    ''' </summary>
    Public Sub SaveEnvironment(env As Environment)
        EnvManager.SaveEnvironment(env)
        UpdateCombobox()
    End Sub

    Private Sub HideWindow()
        Visible = False
        ShowMessage("Doppelklick damit auf Befehle reagiert wird.", 5)
    End Sub

    ''' <summary>
    ''' Uses the Manager's IsListening rather than a local flag, so the toggle stays correct after a
    ''' recognition has stopped listening.
    ''' </summary>
    Private Sub SwitchState()
        If EnvManager.IsListening Then
            SwitchState(ERecognizerState.Stopped)
        Else
            SwitchState(ERecognizerState.Listening)
        End If
    End Sub

    Private Sub EnvironmentRecognized(env As Environment)
        SwitchState(ERecognizerState.Recognized)
    End Sub

    Private Sub SwitchState(state As ERecognizerState)
        Select Case state
            Case ERecognizerState.Listening
                EnvManager.StartListening()
                ShowMessage("Warte auf Befehl..", 100)
                ' Each state loads a fresh icon from disk, so the previous one is disposed first
                ' to release its handle.
                NotifyMain.Icon.Dispose()
                NotifyMain.Icon = New Drawing.Icon("img\gears_recording.ico")
            Case ERecognizerState.Recognized
                EnvManager.StopListening()
                ShowMessage("Befehl erkannt!", 10)
                NotifyMain.Icon.Dispose()
                NotifyMain.Icon = New Drawing.Icon("img\gears_play.ico")
            Case ERecognizerState.Stopped
                EnvManager.StopListening()
                ShowMessage("Gestoppt..", 5)
                NotifyMain.Icon.Dispose()
                NotifyMain.Icon = New Drawing.Icon("img\gears_play.ico")
        End Select
    End Sub

    Private Sub ShowMessage(Text As String, Duration As Integer)
        NotifyMain.BalloonTipText = Text
        NotifyMain.BalloonTipIcon = ToolTipIcon.Info
        NotifyMain.ShowBalloonTip(Duration)
    End Sub

    Private Sub EditEnvironment_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a close by the user is turned into a hide; for any other reason, such as
        ' Application.Exit from the tray menu, the form closes and the tray icon is hidden so it
        ' does not linger.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            HideWindow()
        Else
            NotifyMain.Visible = False
        End If
    End Sub

    Private Sub cbEnvironments_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbEnvironments.SelectedIndexChanged
        ' With no selection SelectedItem is Nothing, which clears the editor's current
        ' environment.
        EnvEditor.CurrentEnvironment = cbEnvironments.SelectedItem
    End Sub

    Private Sub butDeleteEnvironment_Click(sender As Object, e As EventArgs) Handles butDeleteEnvironment.Click
        If MessageBox.Show("Wollen Sie diese Umgebung wirklich löschen?", "Wirklich löschen?", _
                           MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) _
        = Windows.Forms.DialogResult.Yes Then
            If Not EnvEditor.CurrentEnvironment Is Nothing Then
                EnvManager.Environments.Remove(EnvEditor.CurrentEnvironment)

                EnvManager.SaveEnvironments()
                UpdateCombobox()
                ' SelectCurrentItem looks for the editor's environment, which is the one just
                ' removed, so the first remaining entry is selected explicitly.
                SelectFirstItem()
            End If
        End If

    End Sub

    Private Sub butNewEnvironment_Click(sender As Object, e As EventArgs) Handles butNewEnvironment.Click
        ' Stores the edits of the shown environment before the editor switches away from it. The
        ' new entry is then saved at once so it appears in the list and is selected as current.
        SaveEnvironment(EnvEditor.CurrentEnvironment)

        Dim NewEnv As New Environment("<Neue Umgebung>", "", EnvironmentChangeAction.AskForClose)
        EnvEditor.CurrentEnvironment = NewEnv

        SaveEnvironment(NewEnv)
    End Sub

    Private Sub NotifyMain_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyMain.MouseDoubleClick
        SwitchState()
    End Sub

    Private Sub UmgebungenBearbeitenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UmgebungenBearbeitenToolStripMenuItem.Click
        Visible = True
        ' Minimizing only hides the form and leaves it Minimized, so the state is reset to Normal
        ' when the form is reopened.
        WindowState = FormWindowState.Normal
    End Sub

    Private Sub BeendenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BeendenToolStripMenuItem.Click
        Windows.Forms.Application.Exit()
    End Sub

    Private Sub EditEnvironment_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If WindowState = FormWindowState.Minimized Then
            HideWindow()
        End If
    End Sub

    Private Sub EditorBeimStartenÖffnenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditorBeimStartenÖffnenToolStripMenuItem.Click
        EditorBeimStartenÖffnenToolStripMenuItem.Checked = Not EditorBeimStartenÖffnenToolStripMenuItem.Checked

        ' Only read when the form is first shown, so the change takes effect on the next start.
        ApplicationConfig.ShowEditorOnStartup = EditorBeimStartenÖffnenToolStripMenuItem.Checked
    End Sub

    Private Sub AutoStartToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AutoStartToolStripMenuItem.Click
        AutoStartToolStripMenuItem.Checked = Not AutoStartToolStripMenuItem.Checked
        ApplicationConfig.AutoStart = AutoStartToolStripMenuItem.Checked

        ' Called after the new flag is stored in ApplicationConfig.
        ApplicationConfig.HandleAutoStartKey()
    End Sub
End Class
