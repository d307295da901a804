' Defines three environment-change actions with fixed integer values 0 to 2.
Namespace JumpEnvironment

    Public Enum EnvironmentChangeAction
        ''' <summary>
        ''' Brackets allow the keyword Nothing to be used as a member name.
        ''' </summary>
        [Nothing] = 0
        AskForClose = 1
        Close = 2
    End Enum

End Namespace
