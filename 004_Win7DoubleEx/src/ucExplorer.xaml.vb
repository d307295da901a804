' Wraps an explorer browser control so a host can navigate by shell object or typed path, search,
' step through history and move up a level. Each completed navigation stores the new location in
' currentSO and shows its parsing path in tbDirectPath. DoSearch and BrowseUp both rely on that
' stored location. ExplorerHasFocus is raised after every navigation and by a timer that polls the
' browser's focus.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports Microsoft.WindowsAPICodePack.Controls
Imports Microsoft.WindowsAPICodePack.Shell
Imports Microsoft.WindowsAPICodePack.Shell.PropertySystem
Imports System.Globalization
Imports System.Windows.Threading

Partial Public Class ucExplorer

    Public Event ExplorerHasFocus(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' At 250 ms this polls about four times a second.
    ''' </summary>
    Dim HasFocusTimer As New DispatcherTimer With {.Interval = New TimeSpan(0, 0, 0, 0, 250)}

    ''' <summary>
    ''' Nothing until the first navigation completes.
    ''' </summary>
    Public Property currentSO As ShellObject

    'Constructor for the control
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Set up events for changes to the current folder.
        AddHandler eb.ExplorerBrowserControl.NavigationComplete, _
         New EventHandler(Of NavigationCompleteEventArgs)(AddressOf NavigationComplete)
        AddHandler eb.ExplorerBrowserControl.ViewEnumerationComplete, AddressOf Me.ViewEnumerationComplete
        AddHandler HasFocusTimer.Tick, AddressOf HasFocusTimerTick
        HasFocusTimer.Start()
    End Sub
    Public Sub Navigate(ByVal s As ShellObject)
        Try
            If s IsNot Nothing Then eb.ExplorerBrowserControl.Navigate(s)
        Catch ex As Exception
            ' Falls back to Computer before reporting the error, so the view does not stay on a
            ' failed location.
            eb.ExplorerBrowserControl.Navigate(KnownFolders.Computer)
            ShellHelper.ErrorTaskDialog("Ein Navigationsfehler ist aufgetreten", ex)
        End Try

    End Sub
    Public Sub Navigate(ByVal path As String)
        Try
            ' A path that cannot be parsed throws here. It then falls back to Computer without
            ' showing an error dialog.
            Navigate(ShellObject.FromParsingName(path))
        Catch ex As Exception
            Navigate(KnownFolders.Computer)
        End Try
    End Sub

    'Event for when the current folder has changed.
    Private Sub NavigationComplete(ByVal sender As Object, ByVal e As NavigationCompleteEventArgs)
        ' Set here rather than in Navigate, so it only holds locations the browser actually
        ' reached.
        currentSO = e.NewLocation
        tbDirectPath.Text = currentSO.Properties.System.ParsingPath.Value
        RaiseEvent ExplorerHasFocus(Me, New EventArgs)
    End Sub
    Private Sub ViewEnumerationComplete(ByVal sender As Object, ByVal e As EventArgs)
        ' Ends the busy display that DoSearch turns on.
        pbNavi.Visibility = Visibility.Hidden
        tbPath.Opacity = 1
        tbPath.Foreground = Brushes.Black
    End Sub

    Public Sub DoSearch(ByVal search As String)
        Dim cultInfo As CultureInfo = CultureInfo.CurrentCulture

        ' The structured query text is interpreted using the current culture.
        Dim condition As SearchCondition = _
           SearchConditionFactory.ParseStructuredQuery(search, cultInfo)

        pbNavi.Visibility = Visibility.Visible
        tbPath.Opacity = 0.7
        tbPath.Foreground = Brushes.DarkRed

        Try
            ' Searches only within the current location. The search folder is navigated to like
            ' any folder, so NavigationComplete then makes it the new currentSO.
            Navigate(New ShellSearchFolder(condition, New ShellContainer() {currentSO}))
        Catch ex As Exception
            ShellHelper.ErrorTaskDialog("Fehler bei der Suche", ex)
        End Try
    End Sub
    Private Sub tbDirectPath_KeyDown(sender As Object, e As KeyEventArgs) Handles tbDirectPath.KeyDown
        If e.Key = Key.Return Then
            If Not String.IsNullOrEmpty(tbDirectPath.Text.Trim) Then
                Navigate(tbDirectPath.Text.Trim)
            End If
        End If
    End Sub

    Public Sub Browse(ByVal NavDirection As Microsoft.WindowsAPICodePack.Controls.NavigationLogDirection)
        eb.ExplorerBrowserControl.NavigateLogLocation(NavDirection)
    End Sub
    Public Sub BrowseUp()
        ' The parent is read from currentSO, so the current location must be set first.
        If currentSO.Parent IsNot Nothing Then
            Navigate(currentSO.Parent)
        End If
    End Sub

    Private Sub HasFocusTimerTick(sender As Object, e As EventArgs)
        ' Raised on every tick while focus stays in the browser, not only when focus changes.
        If eb.ExplorerBrowserControl.ContainsFocus Then RaiseEvent ExplorerHasFocus(Me, New EventArgs)
    End Sub
End Class
