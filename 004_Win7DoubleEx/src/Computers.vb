Imports System.IO
Imports Microsoft.WindowsAPICodePack.Shell

''' <summary>
''' The drives and libraries that the ribbon galleries list.
''' </summary>
Public Class Computers

    Public Shared Function GetFixedDrives() As List(Of ShellObject)
        Return GetDrives(DriveType.Fixed)
    End Function

    Public Shared Function GetRemovableDrives() As List(Of ShellObject)
        Return GetDrives(DriveType.Removable)
    End Function

    Public Shared Function GetNetworkDrives() As List(Of ShellObject)
        Return GetDrives(DriveType.Network)
    End Function

    ''' <summary>
    ''' The libraries in the Libraries known folder; throws where this machine has none.
    ''' </summary>
    Public Shared Function GetLibraries() As List(Of ShellNonFileSystemFolder)
        Return KnownFolderHelper.FromCanonicalName("Libraries").OfType(Of ShellNonFileSystemFolder)().ToList()
    End Function

    ' Drives without a medium are left out.
    Private Shared Function GetDrives(type As DriveType) As List(Of ShellObject)
        Return (From drive In DriveInfo.GetDrives()
                Where drive.DriveType = type AndAlso drive.IsReady
                Select ShellObject.FromParsingName(drive.RootDirectory.FullName)).ToList()
    End Function

End Class
