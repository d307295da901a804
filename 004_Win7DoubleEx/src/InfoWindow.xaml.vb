' An information window that binds to itself to show the application version, opens clicked
' hyperlinks in an external process and closes on OK.
Imports System.ComponentModel
Imports System.Windows
Imports Microsoft.VisualBasic.ApplicationServices

Public Class InfoWindow

    Private Sub InfoWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        DataContext = Me
    End Sub

    Public ReadOnly Property Version As String
        Get
            Return My.Application.Info.Version.ToString
        End Get
    End Property

    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs) Handles btnOK.Click
        Close()
    End Sub

    Private Sub Hyperlink_RequestNavigate(sender As Object, e As Navigation.RequestNavigateEventArgs)
        Process.Start(New ProcessStartInfo(e.Uri.AbsoluteUri))
        ' Marking the event handled stops any further navigation handling.
        e.Handled = True
    End Sub
End Class
