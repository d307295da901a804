' Collects the running programs that have a visible main window, and writes a starter environments
' file. GetCurrentOpenApplications filters the process list and turns each remaining process into
' an Application carrying its executable path, file description and process ID, with
' CanReadMainModule guarding access to a process's main module. CreateDefaultEnvironmentsFile
' serializes a one-entry list of Environment to the same XML path that EnvironmentsFileExists
' checks.
Imports System.IO
Imports System.Xml.Serialization

Namespace JumpEnvironment
	Public Class EnvironmentHelper
		''' <summary>
		''' Gets the current open applications.
		''' </summary>
		Public Shared Function GetCurrentOpenApplications(IncludeSelf As Boolean) As List(Of Application)
			Dim ApplicationBlacklist As List(Of String) = New List(Of String)()
			ApplicationBlacklist.Add("explorer")

			If Not IncludeSelf Then
				ApplicationBlacklist.Add(Process.GetCurrentProcess().ProcessName)
			End If

			Dim applications As List(Of Application) = New List(Of Application)()

			' The query is evaluated lazily during the For Each below, so applications already
			' holds the earlier matches, and a second process from the same executable file is
			' skipped. AndAlso keeps MainModule from being read until CanReadMainModule has
			' returned True.
			Dim processen = From p In Process.GetProcesses() Where p.MainWindowHandle <> IntPtr.Zero AndAlso Not ApplicationBlacklist.Contains(p.ProcessName) AndAlso CanReadMainModule(p) AndAlso applications.Where(Function(s) s.FilePath = p.MainModule.FileName).Count = 0 Select p

			For Each aktProcess As Process In processen
				Dim aktApp As Application = New Application(aktProcess.MainModule.FileName, aktProcess.MainModule.FileVersionInfo.FileDescription)
				aktApp.ID = aktProcess.Id
				applications.Add(aktApp)
			Next

			Return applications
		End Function

		''' <summary>
		''' The main module of an elevated process, or of one with another bitness, can't be read.
		''' </summary>
		Private Shared Function CanReadMainModule(p As Process) As Boolean
			Try
				Return p.MainModule IsNot Nothing
			Catch ex As ComponentModel.Win32Exception
				Return False
			End Try
		End Function

		Public Shared Function EnvironmentsFileExists() As Boolean
			Return File.Exists(ApplicationConfig.EnvironmentsFilePath)
		End Function

		Public Shared Sub CreateDefaultEnvironmentsFile()
			Dim defaultEnvironments As List(Of Environment) = New List(Of Environment)()

			Dim defaultEnvironment As Environment = New Environment("Testumgebung", "malen", EnvironmentChangeAction.AskForClose)
			defaultEnvironments.Add(defaultEnvironment)
			' The environment was added to the list before its application, but the list holds the
			' same object, so the application is still serialized with it.
			defaultEnvironment.Applications.Add(New Application("mspaint.exe"))

			Using fs As FileStream = New FileStream(ApplicationConfig.EnvironmentsFilePath, FileMode.Create)
				Dim xs As XmlSerializer = New XmlSerializer(defaultEnvironments.[GetType]())
				xs.Serialize(fs, defaultEnvironments)
			End Using
		End Sub
	End Class
End Namespace
