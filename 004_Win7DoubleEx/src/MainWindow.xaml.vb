' Hosts two explorer panes side by side and sends ribbon commands, mouse side buttons and the
' search and run boxes to whichever pane last raised its focus event. Window bounds and both pane
' paths are read from My.Settings at startup and load, then written back on closing. Commands
' start processes through DoShellExecute, using the focused pane's folder as working directory,
' and navigation failures are shown through ErrorTaskDialog. Handlers that use currentExplorer
' need a pane to have reported focus first, because it stays Nothing until then.
Imports Microsoft.WindowsAPICodePack.Shell
Imports Microsoft.WindowsAPICodePack.Controls
Imports Microsoft.Windows.Controls.Ribbon
Imports System.Windows
Imports System.Diagnostics
Imports System.ComponentModel
Imports System.Windows.Input

Public Class MainWindow
    ''' <summary>
    ''' Set only by delegateCurrentExplorer; it holds the pane that most recently raised
    ''' ExplorerHasFocus.
    ''' </summary>
    Dim currentExplorer As ucExplorer

    Dim SettingsFolder As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
    Dim GodMode As String = "GodMode.{ED7BA470-8E54-465E-825C-99712043E01C}"
    ''' <summary>
    ''' Folder under the user's application data, created at construction if absent and opened by
    ''' OpenGodModeFolder.
    ''' </summary>
    Dim GodModePath As String = System.IO.Path.Combine(SettingsFolder, GodMode)

    Sub New()
        InitializeComponent()
        ' Both panes share one handler, so whichever gains focus becomes the target of every
        ' command.
        AddHandler LeftEx.ExplorerHasFocus, AddressOf delegateCurrentExplorer
        AddHandler RightEx.ExplorerHasFocus, AddressOf delegateCurrentExplorer
        If Not System.IO.Directory.Exists(GodModePath) Then System.IO.Directory.CreateDirectory(GodModePath)
        ' Restores the bounds saved in MainWindow_Closing; assigned after InitializeComponent so
        ' they replace the values from the XAML.
        Me.Height = My.Settings.ApplicationHeight
        Me.Width = My.Settings.ApplicationWidth
        Me.Left = My.Settings.ApplicationLeft
        Me.Top = My.Settings.ApplicationTop
    End Sub


    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Navigation waits for Loaded; the paths are the ones stored when the window last closed.
        RightEx.Navigate(My.Settings.RightPath)
        LeftEx.Navigate(My.Settings.LeftPath)
    End Sub


    Private Sub MainWindow_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing

        ' Bounds are stored only in the normal state, so a maximized or minimized size never
        ' replaces the restored geometry.
        If Me.WindowState = WindowState.Normal Then
            My.Settings.ApplicationHeight = Me.Height
            My.Settings.ApplicationWidth = Me.Width
            My.Settings.ApplicationLeft = Me.Left
            My.Settings.ApplicationTop = Me.Top
        End If

        ' The parsing path is stored so MainWindow_Loaded can navigate back to the same folder on
        ' the next start.
        My.Settings.LeftPath = LeftEx.currentSO.Properties.System.ParsingPath.Value
        My.Settings.RightPath = RightEx.currentSO.Properties.System.ParsingPath.Value

        My.Settings.Save()
    End Sub

    Private Sub MainWindow_PreviewMouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.PreviewMouseDown
        ' As a Preview handler on the window, this runs before the panes see the click, so the
        ' side buttons work over either pane.
        If e.XButton1 = MouseButtonState.Pressed Then
            currentExplorer.Browse(NavigationLogDirection.Backward)
        ElseIf e.XButton2 = MouseButtonState.Pressed Then
            currentExplorer.Browse(NavigationLogDirection.Forward)
        End If
    End Sub

    Private Sub btnBrowseBack_Click(sender As Object, e As RoutedEventArgs)
        currentExplorer.Browse(NavigationLogDirection.Backward)
    End Sub

    Private Sub btnBrowseForward_Click(sender As Object, e As RoutedEventArgs)
        currentExplorer.Browse(NavigationLogDirection.Forward)
    End Sub

    Private Sub btnBrowseUp_Click(sender As Object, e As RoutedEventArgs)
        currentExplorer.BrowseUp()
    End Sub

    Private Sub btnCommand_Click(sender As Object, e As RoutedEventArgs)
        DoShellExecute("cmd", chkRunAs.IsChecked, currentExplorer.currentSO.ParsingName)
        ' Marking the click handled stops it from bubbling to parent ribbon elements.
        e.Handled = True
    End Sub

    Private Sub mnuPowerShell_Click(sender As Object, e As RoutedEventArgs)
        DoShellExecute("powershell", chkRunAs.IsChecked, currentExplorer.currentSO.ParsingName)
        e.Handled = True
    End Sub

    Private Sub btnAbout_Click(sender As Object, e As RoutedEventArgs)
        Dim DlgInfo As New InfoWindow
        DlgInfo.Owner = Me
        DlgInfo.ShowDialog()
    End Sub

    Private Sub OpenKnownFolder(sender As Object, e As RoutedEventArgs)
        Try
            ' The ribbon button's Tag carries a known-folder canonical name; an unknown name or a
            ' different source type throws and ends in the dialog.
            Dim kfs As KnownFolder = KnownFolderHelper.FromCanonicalName(DirectCast(e.OriginalSource, RibbonButton).Tag.ToString)
            currentExplorer.Navigate(kfs)
        Catch ex As Exception
            ErrorTaskDialog("Navigation nicht möglich", ex)
        End Try
    End Sub

    Private Sub OpenGodModeFolder(sender As Object, e As RoutedEventArgs)
        Try
            currentExplorer.Navigate(ShellObject.FromParsingName(GodModePath))
        Catch ex As Exception
            ErrorTaskDialog("Fehler bei Navigation GodMode", ex)
        End Try
    End Sub

    Private Sub OpenDrivesAndLibs(sender As Object, e As RoutedEventArgs)
        'Die Kategorien für Laufwerke und Bibliotheken werden über die Tag-Property angesprochen
        'Damit kann der selbe Code für beide Buttons verwendet werden
        Try
            ' A source that is not a RibbonSplitButton fails the cast and is reported the same
            ' way.
            Dim kfs As KnownFolder = KnownFolderHelper.FromCanonicalName(DirectCast(e.OriginalSource, RibbonSplitButton).Tag.ToString)
            currentExplorer.Navigate(kfs)
        Catch ex As Exception
            ErrorTaskDialog("Navigation nicht möglich", ex)
        End Try
    End Sub

    Private Sub btnLibraries_DropDownOpened(sender As Object, e As EventArgs)
        ' The list is rebuilt on each opening, so libraries added since the last opening appear.
        btnLibrariesCategory.ItemsSource = Computers.GetLibraries()
    End Sub

    Private Sub btnComputer_DropDownOpened(sender As Object, e As EventArgs)
        ' All three drive lists are queried again on each opening, so drives attached or removed
        ' meanwhile are reflected.
        btnDrivesCategory.ItemsSource = Computers.GetFixedDrives()
        btnRemovableCategory.ItemsSource = Computers.GetRemovableDrives()
        btnNetworkCategory.ItemsSource = Computers.GetNetworkDrives()
    End Sub

    Private Sub btnDrivesGallery_SelectionChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))
        Try
            currentExplorer.Navigate(CType(e.NewValue, ShellObject))
        Catch ex As Exception
            ErrorTaskDialog("Fehler bei Navigation der Laufwerke", ex)
        Finally
            ' Clearing the selection in Finally, even after a failure, lets the same drive be
            ' chosen again and raise SelectionChanged once more.
            btnDrivesGallery.SelectedItem = Nothing
            e.Handled = True
        End Try
    End Sub

    Private Sub btnLibrariesGallery_SelectionChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))
        Try
            currentExplorer.Navigate(CType(e.NewValue, ShellNonFileSystemFolder))
        Catch ex As Exception
            ErrorTaskDialog("Fehler bei Öffnen der Bibliothek", ex)
        Finally
            btnLibrariesGallery.SelectedItem = Nothing
            e.Handled = True
        End Try
    End Sub

    Private Sub txtSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSearch.KeyDown
        If e.Key = Key.Return Then
            ' Input made only of spaces, such as "   ", trims to empty and starts no search.
            If Not String.IsNullOrEmpty(txtSearch.Text.Trim) Then
                currentExplorer.DoSearch(txtSearch.Text.Trim)
            End If
        End If
    End Sub

    Private Sub txtRun_KeyDown(sender As Object, e As KeyEventArgs) Handles txtRun.KeyDown
        If e.Key = Key.Return Then
            If Not String.IsNullOrEmpty(txtRun.Text.Trim) Then
                ' The trimmed text goes to the shell as is, so it can be a program name, a
                ' document or any target the shell resolves.
                DoShellExecute(txtRun.Text.Trim, chkRunAs.IsChecked, currentExplorer.currentSO.ParsingName)
            End If
        End If
    End Sub

    Private Sub delegateCurrentExplorer(sender As Object, e As EventArgs)
        ' The sender is the pane that raised the event; it is assigned to the ucExplorer field
        ' through late binding.
        currentExplorer = sender
    End Sub

    Private Sub DoShellExecute(value As String, RunAs As Boolean, WorkingDirectory As String)
        Try
            Dim startInfo As New ProcessStartInfo
            ' The runas verb asks the shell for elevation, which works only because
            ' UseShellExecute is set to True.
            If RunAs Then startInfo.Verb = "runas"
            startInfo.UseShellExecute = True
            startInfo.FileName = value.Trim
            startInfo.WorkingDirectory = WorkingDirectory
            Process.Start(startInfo)
        Catch ex As Exception
            ErrorTaskDialog("Fehler bei ShellExecute", ex)
        End Try
    End Sub

End Class
