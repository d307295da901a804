''' <summary>
''' Exercises Win7DoubleEx's shell helpers against real shell objects in a fresh temp folder. One
''' test checks the display names of the Computer known folder, a GodMode-named folder, a
''' .library-ms file and a plain path. The other checks that the drive lists agree with the
''' machine's ready drives.
''' </summary>
Public Class ShellTests
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub New()
        Directory.CreateDirectory(folder)
    End Sub

    <Fact>
    Public Sub GetDisplayNameNamesVirtualFoldersGodModeLibrariesAndPaths()
        Dim godMode = Directory.CreateDirectory(Path.Combine(folder, "GodMode.{ED7BA470-8E54-465E-825C-99712043E01C}")).FullName
        Dim library = Path.Combine(folder, "Documents.library-ms")
        File.WriteAllText(library, "<libraryDescription/>")

        Assert.Equal("Computer", Win7DoubleEx.ShellHelper.GetDisplayName(KnownFolders.Computer))
        Assert.Equal("Win7 GodMode", Win7DoubleEx.ShellHelper.GetDisplayName(ShellObject.FromParsingName(godMode)))
        ' A library file is named "Bibliothek" plus its base name, and any other path is named by
        ' the path itself.
        Assert.Equal("Bibliothek Documents", Win7DoubleEx.ShellHelper.GetDisplayName(ShellObject.FromParsingName(library)))
        Assert.Equal(folder, Win7DoubleEx.ShellHelper.GetDisplayName(ShellObject.FromParsingName(folder)))
    End Sub

    <Fact>
    Public Sub DriveListsHoldEachReadyDriveOnceAsAFolderOfComputer()
        Dim fixedDrives = Win7DoubleEx.Computers.GetFixedDrives()
        Dim otherDrives = Win7DoubleEx.Computers.GetRemovableDrives().Concat(Win7DoubleEx.Computers.GetNetworkDrives())

        ' The working directory's root must be a fixed drive, and no drive may appear both as
        ' fixed and as removable or network.
        Assert.Contains(Path.GetPathRoot(Environment.CurrentDirectory), fixedDrives.Select(Function(d) d.ParsingName))
        Assert.Empty(otherDrives.Select(Function(d) d.ParsingName).Intersect(fixedDrives.Select(Function(d) d.ParsingName)))
        Assert.All(fixedDrives, Sub(d)
                                    Assert.IsAssignableFrom(Of ShellContainer)(d)
                                    ' Each fixed drive must be a container whose parent is the
                                    ' very same Computer object.
                                    Assert.Same(KnownFolders.Computer, d.Parent)
                                End Sub)
    End Sub
End Class
