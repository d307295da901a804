' Gives a readable name for a shell item based on its parsing path, and reports an exception in an
' error task dialog.
Imports Microsoft.WindowsAPICodePack.Shell
Imports Microsoft.WindowsAPICodePack.Dialogs

Public Class ShellHelper

    Public Shared Function GetDisplayName(so As ShellObject) As String
        ' The checks run in order, so a "::{" path takes its display name even if it would also
        ' match a later rule.
        If so.Properties.System.ParsingPath.Value.StartsWith("::{") Then
            Return so.Properties.System.ItemNameDisplay.Value
        End If

        If so.Properties.System.ParsingPath.Value.Contains("GodMode.{") Then
            Return "Win7 GodMode"
        End If

        If so.Properties.System.ParsingPath.Value.EndsWith("library-ms") Then
            ' A library file such as "Music.library-ms" shows as "Bibliothek" followed by its
            ' display name.
            Return String.Format("{0} {1}", "Bibliothek", so.Properties.System.ItemNameDisplay.Value)
        End If

        Return so.Properties.System.ParsingPath.Value
    End Function

    Public Shared Sub ErrorTaskDialog(title As String, ex As Exception)
        Dim td As New TaskDialog()
        td.Icon = TaskDialogStandardIcon.Error
        td.Caption = "Win7 Double Explorer"
        td.InstructionText = title
        td.Text = ex.Message
        td.DetailsCollapsedLabel = "Details einblenden"
        td.DetailsExpandedLabel = "Details ausblenden"
        ' The full exception text, including the stack trace, is shown only when the collapsed
        ' details are expanded. The message above it appears on its own.
        td.DetailsExpandedText = ex.ToString()
        td.StandardButtons = TaskDialogStandardButtons.Ok
        td.Show()

    End Sub

End Class
