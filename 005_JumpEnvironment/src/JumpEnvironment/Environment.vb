' Represents a named group of programs that are launched together, with a rule for the programs
' already open. Execute first applies ChangeAction, closing the other programs outright or after a
' Yes/No prompt, and then starts each listed application in list order. Programs are matched by
' their executable path, ignoring case, so an open program whose path is in the list is left
' running.
Namespace JumpEnvironment
Public Class Environment
    Public Name As String
    Public Command As String
    Public ChangeAction As EnvironmentChangeAction

    ''' <summary>
    ''' Initialised here so an instance from the empty constructor starts with an empty list instead
    ''' of Nothing.
    ''' </summary>
    Public Applications As List(Of Application) = New List(Of Application)

    Public Sub New()
    End Sub

    Public Sub New(ByVal EnvironmentName As String, ByVal EnvironmentCommand As String, ByVal EnvironmentChangeAction As EnvironmentChangeAction)
        Name = EnvironmentName
        Command = EnvironmentCommand
        ChangeAction = EnvironmentChangeAction
    End Sub

    Public Sub Execute()
        ' Runs before the launches, so the close pass only affects programs that were already
        ' open.
        ChangeEnvironment()

        For Each app As Application In Applications
            app.Execute()
        Next
    End Sub

    Private Sub ChangeEnvironment()
        ' Any ChangeAction other than these two cases leaves the open programs alone.
        Select Case ChangeAction
            Case EnvironmentChangeAction.AskForClose
                If AskForClose() Then
                    CloseAction()
                End If
            Case EnvironmentChangeAction.Close
                CloseAction()
        End Select
    End Sub

    Private Sub CloseAction()
        ' Only programs outside this environment are closed; each is asked to close its window,
        ' so it can offer to save.
        For Each app As Application In EnvironmentHelper.GetCurrentOpenApplications(False)
            ' Example: a listed "C:\A\app.exe" keeps an open "c:\a\APP.EXE" running.
            If Not Applications.Any(Function(own) String.Equals(own.FilePath, app.FilePath, StringComparison.OrdinalIgnoreCase)) Then
                app.Close()
            End If
        Next
    End Sub

    Private Function AskForClose() As Boolean
        ' Only a Yes answer returns True; No leaves every window open.
        Return MessageBox.Show("Fenster die nicht zur ausgewählten Umgebung gehören schließen?", "Fenster schließen?", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes
    End Function

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
End Namespace
