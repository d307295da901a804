' Wraps a speech recognition engine that listens on the default audio device for a fixed set of
' command phrases. The constructor creates the engine and loads the phrases as one choice grammar,
' and LoadGrammar can be called again later to replace them. StartRecognize and StopRecognize
' switch continuous recognition on and off and keep the Listening flag in step. Each recognized
' phrase is passed on through SuccessfulRecognized with its text.
Imports System.Speech.Recognition

Namespace JumpEnvironment
	Public Class SpeechRecognitionProvider
		Private Recognizer As SpeechRecognitionEngine

		Public Event SuccessfulRecognized(CommandName As String)
		Public Listening As Boolean = False

		Public Sub New(commands As List(Of String))
			InitSpeechRecognition()
			LoadGrammar(commands.ToArray())
		End Sub

		Private Sub InitSpeechRecognition()
			Try
				Recognizer = New SpeechRecognitionEngine()
				Recognizer.SetInputToDefaultAudioDevice()
				AddHandler Recognizer.SpeechRecognized, AddressOf CommandRecognized
			Catch e As Exception
				MessageBox.Show("Fehler beim Initialisieren der Spracherkennung! Mikrofon nicht angeschloßen?", "Fehler!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			End Try
		End Sub

		Public Sub LoadGrammar(commands As String())
			' Without an engine (its creation failed and was shown) there is nothing to load into.
			If Recognizer Is Nothing Then Return
			Recognizer.UnloadAllGrammars()
			' Choices need at least one command, so without any no grammar is loaded.
			If commands.Length = 0 Then Return

			Dim Gbuilder As New GrammarBuilder()
			Gbuilder.Append(New Choices(commands))

			Dim gram As Grammar = New Grammar(Gbuilder)

			Recognizer.LoadGrammar(gram)
		End Sub

		Public Sub StartRecognize()
			Try
				' Multiple keeps recognizing phrase after phrase until RecognizeAsyncStop is
				' called.
				Recognizer.RecognizeAsync(RecognizeMode.Multiple)
				Listening = True
			Catch e As Exception
				MessageBox.Show("Fehler beim Initialisieren der Spracherkennung! Mikrofon nicht angeschloßen?", "Fehler!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				Listening = False
			End Try
		End Sub

		Public Sub StopRecognize()
			Try
				Recognizer.RecognizeAsyncStop()
			Catch e As Exception
				MessageBox.Show("Fehler beim Initialisieren der Spracherkennung! Mikrofon nicht angeschloßen?", "Fehler!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Finally
				' Listening is cleared even when stopping fails, so IsListening in the caller
				' reports that it is not listening.
				Listening = False
			End Try
		End Sub

		''' <summary>
		''' Called when the user say a correct command.
		''' </summary>
		Private Sub CommandRecognized(sender As Object, e As SpeechRecognizedEventArgs)
			' The text is one of the command phrases of the loaded grammar.
			RaiseEvent SuccessfulRecognized(e.Result.Text)
		End Sub
	End Class
End Namespace
