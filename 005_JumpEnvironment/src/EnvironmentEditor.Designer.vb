<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EnvironmentEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tbName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblCommand = New System.Windows.Forms.Label()
        Me.tbCommand = New System.Windows.Forms.TextBox()
        Me.lbApplications = New System.Windows.Forms.ListBox()
        Me.cmsApplications = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.DateiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AktuellGeoeffnetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiExecute = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiDeleteAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.butSave = New System.Windows.Forms.Button()
        Me.rbCloseWindows = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbAskForClose = New System.Windows.Forms.RadioButton()
        Me.rbNothing = New System.Windows.Forms.RadioButton()
        Me.butAddOpenWindows = New System.Windows.Forms.Button()
        Me.cmsApplications.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(3, 24)
        Me.tbName.Name = "tbName"
        Me.tbName.Size = New System.Drawing.Size(224, 20)
        Me.tbName.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(2, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Name:"
        '
        'lblCommand
        '
        Me.lblCommand.AutoSize = True
        Me.lblCommand.Location = New System.Drawing.Point(2, 52)
        Me.lblCommand.Name = "lblCommand"
        Me.lblCommand.Size = New System.Drawing.Size(40, 13)
        Me.lblCommand.TabIndex = 3
        Me.lblCommand.Text = "Befehl:"
        '
        'tbCommand
        '
        Me.tbCommand.Location = New System.Drawing.Point(3, 68)
        Me.tbCommand.Name = "tbCommand"
        Me.tbCommand.Size = New System.Drawing.Size(224, 20)
        Me.tbCommand.TabIndex = 2
        '
        'lbApplications
        '
        Me.lbApplications.ContextMenuStrip = Me.cmsApplications
        Me.lbApplications.FormattingEnabled = True
        Me.lbApplications.Location = New System.Drawing.Point(3, 110)
        Me.lbApplications.Name = "lbApplications"
        Me.lbApplications.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbApplications.Size = New System.Drawing.Size(524, 186)
        Me.lbApplications.TabIndex = 4
        '
        'cmsApplications
        '
        Me.cmsApplications.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiAdd, Me.tsmiExecute, Me.tsmiDelete, Me.tsmiDeleteAll})
        Me.cmsApplications.Name = "cmsApplications"
        Me.cmsApplications.Size = New System.Drawing.Size(153, 114)
        '
        'tsmiAdd
        '
        Me.tsmiAdd.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DateiToolStripMenuItem, Me.AktuellGeoeffnetToolStripMenuItem})
        Me.tsmiAdd.Name = "tsmiAdd"
        Me.tsmiAdd.Size = New System.Drawing.Size(152, 22)
        Me.tsmiAdd.Text = "Hinzufügen"
        Me.tsmiAdd.ToolTipText = "Ein neues Programm hinzufügen"
        '
        'DateiToolStripMenuItem
        '
        Me.DateiToolStripMenuItem.Name = "DateiToolStripMenuItem"
        Me.DateiToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.DateiToolStripMenuItem.Text = "Datei..."
        '
        'AktuellGeoeffnetToolStripMenuItem
        '
        Me.AktuellGeoeffnetToolStripMenuItem.Name = "AktuellGeoeffnetToolStripMenuItem"
        Me.AktuellGeoeffnetToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.AktuellGeoeffnetToolStripMenuItem.Text = "Aktuell geöffnet"
        '
        'tsmiExecute
        '
        Me.tsmiExecute.Enabled = False
        Me.tsmiExecute.Name = "tsmiExecute"
        Me.tsmiExecute.Size = New System.Drawing.Size(145, 22)
        Me.tsmiExecute.Text = "Starten..."
        Me.tsmiExecute.ToolTipText = "Startet die ausgewählte Anwendung"
        '
        'tsmiDelete
        '
        Me.tsmiDelete.Enabled = False
        Me.tsmiDelete.Name = "tsmiDelete"
        Me.tsmiDelete.Size = New System.Drawing.Size(145, 22)
        Me.tsmiDelete.Text = "Löschen"
        Me.tsmiDelete.ToolTipText = "Löscht den ausgewählten Eintrag"
        '
        'tsmiDeleteAll
        '
        Me.tsmiDeleteAll.Name = "tsmiDeleteAll"
        Me.tsmiDeleteAll.Size = New System.Drawing.Size(145, 22)
        Me.tsmiDeleteAll.Text = "Alle löschen"
        Me.tsmiDeleteAll.ToolTipText = "Löscht alle Einträge"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(2, 94)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Programme:"
        '
        'butSave
        '
        Me.butSave.Location = New System.Drawing.Point(452, 302)
        Me.butSave.Name = "butSave"
        Me.butSave.Size = New System.Drawing.Size(75, 23)
        Me.butSave.TabIndex = 6
        Me.butSave.Text = "Speichern"
        Me.butSave.UseVisualStyleBackColor = True
        '
        'rbCloseWindows
        '
        Me.rbCloseWindows.AutoSize = True
        Me.rbCloseWindows.Location = New System.Drawing.Point(6, 38)
        Me.rbCloseWindows.Name = "rbCloseWindows"
        Me.rbCloseWindows.Size = New System.Drawing.Size(152, 17)
        Me.rbCloseWindows.TabIndex = 7
        Me.rbCloseWindows.Text = "Sonstige Fenster schließen"
        Me.rbCloseWindows.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbAskForClose)
        Me.GroupBox1.Controls.Add(Me.rbNothing)
        Me.GroupBox1.Controls.Add(Me.rbCloseWindows)
        Me.GroupBox1.Location = New System.Drawing.Point(233, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(294, 84)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Aktuelle Umgebung (sonstige Fenster schließen?)"
        '
        'rbAskForClose
        '
        Me.rbAskForClose.AutoSize = True
        Me.rbAskForClose.Checked = True
        Me.rbAskForClose.Location = New System.Drawing.Point(6, 19)
        Me.rbAskForClose.Name = "rbAskForClose"
        Me.rbAskForClose.Size = New System.Drawing.Size(187, 17)
        Me.rbAskForClose.TabIndex = 9
        Me.rbAskForClose.TabStop = True
        Me.rbAskForClose.Text = "Jedes mal nachfragen (empfohlen)"
        Me.rbAskForClose.UseVisualStyleBackColor = True
        '
        'rbNothing
        '
        Me.rbNothing.AutoSize = True
        Me.rbNothing.Location = New System.Drawing.Point(6, 59)
        Me.rbNothing.Name = "rbNothing"
        Me.rbNothing.Size = New System.Drawing.Size(178, 17)
        Me.rbNothing.TabIndex = 8
        Me.rbNothing.Text = "Sonstige Fenster nicht schließen"
        Me.rbNothing.UseVisualStyleBackColor = True
        '
        'butAddOpenWindows
        '
        Me.butAddOpenWindows.Location = New System.Drawing.Point(3, 302)
        Me.butAddOpenWindows.Name = "butAddOpenWindows"
        Me.butAddOpenWindows.Size = New System.Drawing.Size(148, 23)
        Me.butAddOpenWindows.TabIndex = 9
        Me.butAddOpenWindows.Text = "Aktuelle Fenster hinzufügen"
        Me.butAddOpenWindows.UseVisualStyleBackColor = True
        '
        'EnvironmentEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.butAddOpenWindows)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.butSave)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lbApplications)
        Me.Controls.Add(Me.lblCommand)
        Me.Controls.Add(Me.tbCommand)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbName)
        Me.Name = "EnvironmentEditor"
        Me.Size = New System.Drawing.Size(530, 335)
        Me.cmsApplications.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblCommand As System.Windows.Forms.Label
    Friend WithEvents tbCommand As System.Windows.Forms.TextBox
    Friend WithEvents lbApplications As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents butSave As System.Windows.Forms.Button
    Friend WithEvents rbCloseWindows As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbAskForClose As System.Windows.Forms.RadioButton
    Friend WithEvents rbNothing As System.Windows.Forms.RadioButton
    Friend WithEvents butAddOpenWindows As System.Windows.Forms.Button
    Friend WithEvents cmsApplications As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmiAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiExecute As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiDeleteAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DateiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AktuellGeoeffnetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
