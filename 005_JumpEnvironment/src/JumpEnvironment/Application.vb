' Describes one program in an environment as a file path, a display name and a process ID. Execute
' launches the path, and Close asks the process with the stored ID to close its main window.
Imports System.IO

Namespace JumpEnvironment
Public Class Application
    Public ID As Integer
    Public DisplayName As String
    Public FilePath As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal ApplicationPath As String)
        ' The display name defaults to the file name without its extension, so
        ' "C:\Tools\notepad.exe" becomes "notepad".
        Me.New(ApplicationPath, Path.GetFileNameWithoutExtension(ApplicationPath))
    End Sub

    Public Sub New(ByVal ApplicationPath As String, ByVal DisplayName As String)
        FilePath = ApplicationPath

        Me.DisplayName = DisplayName
    End Sub

    Public Sub Execute()
        Dim startInfo As New ProcessStartInfo(FilePath)

        Process.Start(startInfo)
    End Sub

    Public Sub Close()
        Dim app As Process = Process.GetProcessById(ID)
        If app IsNot Nothing Then
            ' This only sends a close request; the program may refuse it or prompt the user first.
            app.CloseMainWindow()
        End If
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("{0} ({1})", DisplayName, FilePath)
    End Function
End Class
End Namespace
