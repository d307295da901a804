' Keeps three settings in the executable's own .config file and mirrors the AutoStart flag into
' the current user's Windows Run registry key. The shared Configuration is opened once, on first
' use of the class, and every setter writes its value and saves the whole file at once.
' HandleAutoStartKey reads AutoStart and then adds or removes the Run entry, so it belongs after
' AutoStart has been changed.
Imports System.Configuration
Imports Microsoft.Win32

Public Class ApplicationConfig

    ''' <summary>
    ''' Each property reads a fixed appSettings key through this object; if a key is absent from the
    ''' file, the indexer gives Nothing and reading Value fails.
    ''' </summary>
    Public Shared Config As Configuration = ConfigurationManager.OpenExeConfiguration(Application.ExecutablePath)

    Public Shared Property EnvironmentsFilePath As String
        Get
            Return Config.AppSettings.Settings("EnvironmentsFilePath").Value
        End Get
        Set(value As String)
            Config.AppSettings.Settings("EnvironmentsFilePath").Value = value
            Config.Save()
        End Set
    End Property

    Public Shared Property AutoStart As Boolean
        Get
            ' Convert.ToBoolean accepts "True" or "False" in any case and throws a FormatException
            ' for other text; the setter writes value.ToString, so its output reads back
            ' correctly.
            Return Convert.ToBoolean(Config.AppSettings.Settings("AutoStart").Value)
        End Get
        Set(value As Boolean)
            Config.AppSettings.Settings("AutoStart").Value = value.ToString
            Config.Save()
        End Set
    End Property

    Public Shared Property ShowEditorOnStartup As Boolean
        Get
            Return Convert.ToBoolean(Config.AppSettings.Settings("ShowEditorOnStartup").Value)
        End Get
        Set(value As Boolean)
            Config.AppSettings.Settings("ShowEditorOnStartup").Value = value.ToString
            Config.Save()
        End Set
    End Property

    Public Shared Sub HandleAutoStartKey()
        If AutoStart Then
            AddAutoStartKey()
        Else
            RemoveAutoStartKey()
        End If
    End Sub

    Public Shared Sub AddAutoStartKey()
        ' The current user's Run key needs no administrator rights; OpenSubKey returns Nothing
        ' when the key is missing.
        Dim rkApp As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)

        ' The value is named after the assembly and holds the full executable path, so Windows
        ' starts this program at logon; an existing entry of that name is overwritten.
        rkApp.SetValue(My.Application.Info.AssemblyName, Application.ExecutablePath)

        rkApp.Close()
    End Sub

    Public Shared Sub RemoveAutoStartKey()
        Dim rkApp As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)

        ' False suppresses the exception when the value is missing, so this is harmless when
        ' autostart was never set.
        rkApp.DeleteValue(My.Application.Info.AssemblyName, False)

        rkApp.Close()
    End Sub

End Class
