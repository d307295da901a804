<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditEnvironment
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.cbEnvironments = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.gbEnvironment = New System.Windows.Forms.GroupBox()
        Me.butNewEnvironment = New System.Windows.Forms.Button()
        Me.butDeleteEnvironment = New System.Windows.Forms.Button()
        Me.NotifyMain = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.cmsNotify = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UmgebungenBearbeitenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutoStartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditorBeimStartenÖffnenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BeendenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsNotify.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbEnvironments
        '
        Me.cbEnvironments.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbEnvironments.FormattingEnabled = True
        Me.cbEnvironments.Location = New System.Drawing.Point(80, 12)
        Me.cbEnvironments.Name = "cbEnvironments"
        Me.cbEnvironments.Size = New System.Drawing.Size(206, 21)
        Me.cbEnvironments.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Umgebung:"
        '
        'gbEnvironment
        '
        Me.gbEnvironment.Location = New System.Drawing.Point(12, 39)
        Me.gbEnvironment.Name = "gbEnvironment"
        Me.gbEnvironment.Size = New System.Drawing.Size(554, 360)
        Me.gbEnvironment.TabIndex = 2
        Me.gbEnvironment.TabStop = False
        Me.gbEnvironment.Text = "Umgebung bearbeiten"
        '
        'butNewEnvironment
        '
        Me.butNewEnvironment.Location = New System.Drawing.Point(292, 11)
        Me.butNewEnvironment.Name = "butNewEnvironment"
        Me.butNewEnvironment.Size = New System.Drawing.Size(75, 23)
        Me.butNewEnvironment.TabIndex = 3
        Me.butNewEnvironment.Text = "Neu"
        Me.butNewEnvironment.UseVisualStyleBackColor = True
        '
        'butDeleteEnvironment
        '
        Me.butDeleteEnvironment.Location = New System.Drawing.Point(491, 11)
        Me.butDeleteEnvironment.Name = "butDeleteEnvironment"
        Me.butDeleteEnvironment.Size = New System.Drawing.Size(75, 23)
        Me.butDeleteEnvironment.TabIndex = 4
        Me.butDeleteEnvironment.Text = "Löschen"
        Me.butDeleteEnvironment.UseVisualStyleBackColor = True
        '
        'NotifyMain
        '
        Me.NotifyMain.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.NotifyMain.BalloonTipText = "Listening..."
        Me.NotifyMain.ContextMenuStrip = Me.cmsNotify
        Me.NotifyMain.Text = "JumpEnvironment"
        Me.NotifyMain.Visible = True
        '
        'cmsNotify
        '
        Me.cmsNotify.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UmgebungenBearbeitenToolStripMenuItem, Me.OptionenToolStripMenuItem, Me.BeendenToolStripMenuItem})
        Me.cmsNotify.Name = "cmsNotify"
        Me.cmsNotify.Size = New System.Drawing.Size(213, 92)
        '
        'UmgebungenBearbeitenToolStripMenuItem
        '
        Me.UmgebungenBearbeitenToolStripMenuItem.Name = "UmgebungenBearbeitenToolStripMenuItem"
        Me.UmgebungenBearbeitenToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.UmgebungenBearbeitenToolStripMenuItem.Text = "Umgebungen bearbeiten.."
        '
        'OptionenToolStripMenuItem
        '
        Me.OptionenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AutoStartToolStripMenuItem, Me.EditorBeimStartenÖffnenToolStripMenuItem})
        Me.OptionenToolStripMenuItem.Name = "OptionenToolStripMenuItem"
        Me.OptionenToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.OptionenToolStripMenuItem.Text = "Optionen"
        '
        'AutoStartToolStripMenuItem
        '
        Me.AutoStartToolStripMenuItem.Name = "AutoStartToolStripMenuItem"
        Me.AutoStartToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.AutoStartToolStripMenuItem.Text = "AutoStart"
        '
        'EditorBeimStartenÖffnenToolStripMenuItem
        '
        Me.EditorBeimStartenÖffnenToolStripMenuItem.Name = "EditorBeimStartenÖffnenToolStripMenuItem"
        Me.EditorBeimStartenÖffnenToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.EditorBeimStartenÖffnenToolStripMenuItem.Text = "Editor beim Starten öffnen"
        '
        'BeendenToolStripMenuItem
        '
        Me.BeendenToolStripMenuItem.Name = "BeendenToolStripMenuItem"
        Me.BeendenToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.BeendenToolStripMenuItem.Text = "Beenden"
        '
        'EditEnvironment
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(578, 411)
        Me.Controls.Add(Me.butDeleteEnvironment)
        Me.Controls.Add(Me.butNewEnvironment)
        Me.Controls.Add(Me.gbEnvironment)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbEnvironments)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "EditEnvironment"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "JumpEnvironment - Umgebungen"
        Me.cmsNotify.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbEnvironments As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gbEnvironment As System.Windows.Forms.GroupBox
    Friend WithEvents butNewEnvironment As System.Windows.Forms.Button
    Friend WithEvents butDeleteEnvironment As System.Windows.Forms.Button
    Friend WithEvents NotifyMain As System.Windows.Forms.NotifyIcon
    Friend WithEvents cmsNotify As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents UmgebungenBearbeitenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BeendenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoStartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditorBeimStartenÖffnenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
