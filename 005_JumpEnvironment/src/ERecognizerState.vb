''' <summary>
''' Lists the three states a recognizer can be in; no transitions are defined here.
''' </summary>
Public Enum ERecognizerState
    Stopped
    Listening
    Recognized
End Enum
