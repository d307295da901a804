' Stand-in for the framework's System.Speech (Mono has none, and this machine has no microphone).
' Its "default audio device" is standard input: while it recognizes, each line read is one
' utterance, and a line that is one of the loaded grammars' phrases is recognized.
Namespace Global.System.Speech.Recognition

    ''' <summary>
    ''' Only Multiple exists here, while the framework's enum also has Single (value 0), which stops
    ''' after one recognition.
    ''' </summary>
    Public Enum RecognizeMode
        Multiple = 1
    End Enum

    Public Class Choices
        Friend ReadOnly Phrases As String()

        Public Sub New(ParamArray phrases As String())
            Me.Phrases = phrases
        End Sub
    End Class

    Public Class GrammarBuilder
        Friend ReadOnly Phrases As New List(Of String)

        Public Sub Append(alternateChoices As Choices)
            Phrases.AddRange(alternateChoices.Phrases)
        End Sub
    End Class

    Public Class Grammar
        Friend ReadOnly Phrases As List(Of String)

        Public Sub New(builder As GrammarBuilder)
            Phrases = New List(Of String)(builder.Phrases)
        End Sub
    End Class

    Public Class RecognitionResult
        Public ReadOnly Property Text As String

        Friend Sub New(text As String)
            Me.Text = text
        End Sub
    End Class

    Public Class SpeechRecognizedEventArgs
        Inherits EventArgs

        Public ReadOnly Property Result As RecognitionResult

        Friend Sub New(result As RecognitionResult)
            Me.Result = result
        End Sub
    End Class

    Public Class SpeechRecognitionEngine
        Private ReadOnly grammars As New List(Of Grammar)
        Private listenContext As SynchronizationContext
        Private listening As Boolean
        Private reader As Thread

        Public Event SpeechRecognized As EventHandler(Of SpeechRecognizedEventArgs)

        ''' <summary>
        ''' Empty in this stub, since input is always standard input; the framework instead binds
        ''' the recognizer to the system's default audio device.
        ''' </summary>
        Public Sub SetInputToDefaultAudioDevice()
        End Sub

        Public Sub LoadGrammar(grammar As Grammar)
            SyncLock grammars
                grammars.Add(grammar)
            End SyncLock
        End Sub

        Public Sub UnloadAllGrammars()
            SyncLock grammars
                grammars.Clear()
            End SyncLock
        End Sub

        ''' <summary>
        ''' Recognized phrases are raised on the synchronization context of this call, if it has one.
        ''' </summary>
        Public Sub RecognizeAsync(mode As RecognizeMode)
            ' The mode argument is ignored, so recognition always continues as with Multiple.
            listenContext = SynchronizationContext.Current
            listening = True
            If reader Is Nothing Then
                reader = New Thread(AddressOf ReadUtterances) With {.IsBackground = True}
                reader.Start()
            End If
        End Sub

        Public Sub RecognizeAsyncStop()
            listening = False
        End Sub

        Private Sub ReadUtterances()
            Dim line As String = Console.In.ReadLine()
            Do While line IsNot Nothing
                If listening AndAlso IsPhrase(line) Then
                    Dim args As New SpeechRecognizedEventArgs(New RecognitionResult(line))
                    If listenContext Is Nothing Then
                        RaiseEvent SpeechRecognized(Me, args)
                    Else
                        listenContext.Post(Sub(state) RaiseEvent SpeechRecognized(Me, args), Nothing)
                    End If
                End If
                line = Console.In.ReadLine()
            Loop
        End Sub

        Private Function IsPhrase(line As String) As Boolean
            SyncLock grammars
                For Each loaded In grammars
                    If loaded.Phrases.Contains(line) Then Return True
                Next
            End SyncLock
            Return False
        End Function
    End Class

End Namespace
