''' <summary>
''' Edits one environment through a form. Assigning CurrentEnvironment fills the name, command,
''' change-action radio buttons and application list. The user then changes the list by file dialog,
''' by currently open windows or by deleting selections. The list box holds the working set, and
''' nothing is written back until Save copies the list and fields into the environment and raises
''' SaveEnvironment. The Load handler must run first, because it subscribes to the shared
''' ApplicationClicked event that feeds the context menu's open-window entries into the list.
''' </summary>
Public Class EnvironmentEditor
    Public Event SaveEnvironment(ByVal env As JumpEnvironment.Environment)

    Private _CurrentEnvironment As JumpEnvironment.Environment
    Public Property CurrentEnvironment() As JumpEnvironment.Environment
        Get
            Return _CurrentEnvironment
        End Get
        Set(ByVal value As JumpEnvironment.Environment)
            _CurrentEnvironment = value
            ' Every assignment reloads the controls; assigning Nothing leaves them showing the
            ' previous environment's values.
            ReloadInformations()
        End Set
    End Property

    Private Sub ReloadInformations()
        If CurrentEnvironment IsNot Nothing Then
            tbName.Text = CurrentEnvironment.Name
            tbCommand.Text = CurrentEnvironment.Command
            ' Exactly one button is checked only when ChangeAction matches one of these three
            ' values; otherwise all stay unchecked and GetSelectedChangeAction falls back to
            ' AskForClose.
            rbAskForClose.Checked = (CurrentEnvironment.ChangeAction = JumpEnvironment.EnvironmentChangeAction.AskForClose)
            rbCloseWindows.Checked = (CurrentEnvironment.ChangeAction = JumpEnvironment.EnvironmentChangeAction.Close)
            rbNothing.Checked = (CurrentEnvironment.ChangeAction = JumpEnvironment.EnvironmentChangeAction.Nothing)
            lbApplications.Items.Clear()
            ' The list holds the Application objects themselves, so Save puts the same instances
            ' back.
            lbApplications.Items.AddRange(CurrentEnvironment.Applications.ToArray)
        End If
    End Sub

    Private Sub PromptAndAddFiles()
        Dim files As String() = PromptFiles()
        Dim application As JumpEnvironment.Application
        ' A cancelled dialog yields an empty array, so nothing is added.
        For Each filename In files
            application = New JumpEnvironment.Application(filename)
            lbApplications.Items.Add(application)
        Next
    End Sub

    Private Function PromptFiles() As String()
        Using fileDialog As New OpenFileDialog()
            fileDialog.Title = "Datei auswählen..."
            fileDialog.Multiselect = True
            If (fileDialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                Return fileDialog.FileNames()
            End If
        End Using

        Return New String() {}
    End Function

    Private Sub RemoveSelectedItems()
        ' Each pass removes the first selected item, which shrinks SelectedItems, so the loop ends
        ' and also handles multi-selection.
        Do While lbApplications.SelectedItems.Count > 0
            lbApplications.Items.Remove(lbApplications.SelectedItem)
        Loop
    End Sub

    Private Function GetSelectedChangeAction() As JumpEnvironment.EnvironmentChangeAction
        ' The first checked button wins, in this order; with none checked, Case Else defaults to
        ' AskForClose.
        Select Case True
            Case rbAskForClose.Checked
                Return JumpEnvironment.EnvironmentChangeAction.AskForClose
            Case rbCloseWindows.Checked
                Return JumpEnvironment.EnvironmentChangeAction.Close
            Case rbNothing.Checked
                Return JumpEnvironment.EnvironmentChangeAction.Nothing
            Case Else
                Return JumpEnvironment.EnvironmentChangeAction.AskForClose
        End Select
    End Function

#Region "Events"

    Private Sub lbApplications_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbApplications.DoubleClick
        PromptAndAddFiles()
    End Sub

    Private Sub lbApplications_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lbApplications.KeyDown
        If (lbApplications.SelectedIndex <> -1) Then
            If (e.KeyCode = Keys.Delete) Then
                RemoveSelectedItems()
            End If
        End If
    End Sub

    Private Sub butAddOpenWindows_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAddOpenWindows.Click
        lbApplications.Items.AddRange(JumpEnvironment.EnvironmentHelper.GetCurrentOpenApplications(True).ToArray)
    End Sub

    Private Sub butSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSave.Click
        ' Only the command is required; an empty name is accepted.
        If (tbCommand.Text.Length <= 0) Then
            MessageBox.Show("Bitte geben Sie einen Befehl für diese Umgebung ein.", "Fehlende Eingabe!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        If CurrentEnvironment Is Nothing Then
            ' Sets the field directly so the setter's reload does not overwrite the values just
            ' typed into the controls with the new environment's empty ones.
            _CurrentEnvironment = New JumpEnvironment.Environment()
        End If

        ' Clears and refills the environment's list rather than merging, so it ends up matching
        ' the list box contents and order.
        CurrentEnvironment.Applications.Clear()
        For Each app In lbApplications.Items
            CurrentEnvironment.Applications.Add(app)
        Next

        CurrentEnvironment.Name = tbName.Text
        CurrentEnvironment.Command = tbCommand.Text
        CurrentEnvironment.ChangeAction = GetSelectedChangeAction()

        ' Subscribers receive the same environment object that was assigned, changed in place, or
        ' a new one on first save.
        RaiseEvent SaveEnvironment(CurrentEnvironment)
    End Sub

    Private Sub tsmiExecute_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiExecute.Click
        For Each App In lbApplications.SelectedItems
            ' Each selected item is cast back to Application before it is executed.
            CType(App, JumpEnvironment.Application).Execute()
        Next
    End Sub

    Private Sub tsmiDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiDelete.Click
        RemoveSelectedItems()
    End Sub

    Private Sub tsmiDeleteAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiDeleteAll.Click
        lbApplications.Items.Clear()
    End Sub

    Private Sub cmsApplications_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmsApplications.Opening
        ' Delete and Execute need at least one selected item.
        tsmiDelete.Enabled = (lbApplications.SelectedIndices.Count > 0)
        tsmiExecute.Enabled = (lbApplications.SelectedIndices.Count > 0)

        ' The submenu is rebuilt on every opening so it lists the windows open at that moment.
        AktuellGeoeffnetToolStripMenuItem.DropDownItems.Clear()
        For Each Application In JumpEnvironment.EnvironmentHelper.GetCurrentOpenApplications(True)
            AktuellGeoeffnetToolStripMenuItem.DropDownItems.Add(New OpenApplicationToolstripItem(Application))
        Next
    End Sub

    Private Sub EnvironmentEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ApplicationClicked is accessed through the type name, so it is a shared event; without
        ' this subscription, clicking an open-window entry adds nothing.
        AddHandler OpenApplicationToolstripItem.ApplicationClicked, AddressOf ToolStripOpenApplicationClicked
    End Sub

    Private Sub ToolStripOpenApplicationClicked(ByVal app As JumpEnvironment.Application)
        lbApplications.Items.Add(app)
    End Sub

    Private Sub DateiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateiToolStripMenuItem.Click
        PromptAndAddFiles()
    End Sub

#End Region

End Class
