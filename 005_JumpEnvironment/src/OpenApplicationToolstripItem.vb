''' <summary>
''' Menu item that keeps an Application in its Tag and shows its DisplayName. Clicking it raises a
''' Shared event with that Application, heard for every instance.
''' </summary>
Public Class OpenApplicationToolstripItem
    Inherits Windows.Forms.ToolStripMenuItem
    Public Sub New(ByVal app As JumpEnvironment.Application)
        MyBase.New()

        Tag = app
        Text = app.DisplayName
    End Sub
    Public Shared Event ApplicationClicked(app As JumpEnvironment.Application)
    Private Sub Clicked(sender As Object, e As EventArgs) Handles Me.Click
        RaiseEvent ApplicationClicked(Tag)
    End Sub
End Class
