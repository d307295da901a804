' Holds the environments loaded from the XML file and ties them to voice commands. The constructor
' loads the list first and then builds the speech provider from the non-empty commands, so the
' grammar matches what was loaded. A recognized phrase is mapped back to its environment,
' announced through EnvironmentRecognized and then executed. SaveEnvironment writes the whole list
' and reloads the grammar, so a new or changed command can be spoken.
Imports System.IO
Imports System.Xml.Serialization

Namespace JumpEnvironment
	Public Class Manager
		Public Environments As List(Of Environment)
		Public Shared EnvironmentsPath As String = "Environments.xml"
		Public SpeechProvider As SpeechRecognitionProvider

		Public Event EnvironmentRecognized(env As Environment)

		Public ReadOnly Property IsListening() As Boolean
			Get
				Return SpeechProvider.Listening
			End Get
		End Property

		Public Sub StartListening()
			SpeechProvider.StartRecognize()
		End Sub

		Public Sub StopListening()
			SpeechProvider.StopRecognize()
		End Sub

		Public Sub New()
			Environments = New List(Of Environment)()
			LoadEnvironments()

			SpeechProvider = New SpeechRecognitionProvider(GetCommands())
			AddHandler SpeechProvider.SuccessfulRecognized, AddressOf CommandRecognized
		End Sub

		Public Sub ExecuteEnvironment(Environment As Environment)
			Environment.Execute()
		End Sub

		Private Function GetEnvironmentByName(Name As String) As Environment
			' First throws if no environment has this command. The recognized text comes from the
			' loaded grammar, so it normally matches. When two environments share a command, the
			' earlier one in the list wins.
			Return Environments.Where(Function(e) e.Command = Name).First()
		End Function

		Private Function GetCommands() As List(Of String)
			Dim Commands = From e In Environments Where e.Command.Length > 0 Select e.Command

			Return Commands.ToList()
		End Function

		''' <summary>
		''' Will be called when the user says a command.
		''' </summary>
		Private Sub CommandRecognized(CommandName As String)
			Dim Environment As Environment = GetEnvironmentByName(CommandName)

			' The event is raised before execution, so handlers see the environment before it
			' runs.
			RaiseEvent EnvironmentRecognized(Environment)

			ExecuteEnvironment(Environment)
		End Sub

		Private Sub LoadEnvironments()
			If File.Exists(ApplicationConfig.EnvironmentsFilePath) Then

				Using fs As FileStream = New FileStream(ApplicationConfig.EnvironmentsFilePath, FileMode.Open)
					Dim xs As XmlSerializer = New XmlSerializer(GetType(List(Of Environment)))
					' Replaces the empty list created in the constructor. Without a file, that
					' empty list stays.
					Environments = CType(xs.Deserialize(fs), List(Of Environment))
				End Using
			End If
		End Sub

        Public Sub SaveEnvironments()
            If Environments IsNot Nothing Then
                Using fs As FileStream = New FileStream(ApplicationConfig.EnvironmentsFilePath, FileMode.Create)
                    Dim xs As XmlSerializer = New XmlSerializer(Environments.[GetType]())
                    xs.Serialize(fs, Environments)
                End Using
            End If
        End Sub

        Public Sub SaveEnvironment(env As Environment)
            If Not Environments.Contains(env) Then
                Environments.Add(env)
            End If

            SaveEnvironments()

            SpeechProvider.LoadGrammar(GetCommands().ToArray())
        End Sub
    End Class
End Namespace
