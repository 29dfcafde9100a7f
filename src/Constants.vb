Option Explicit On

''' <summary>
''' Text and number constants, and the enums whose members stand for speech levels, the
''' termination counter and the screen metrics the code asks for.
''' </summary>
Public Module Constants
    Public Const cCr As String = vbCr
    Public Const DQ As String = """"
    Public Const TEXT_BLANK As String = ""
    Public Const FULL_STOP As String = "."
    Public Const tiN0 As Integer = 0
    Public Const tiN1 As Integer = 1
    Public Const tiN4 As Integer = 4

    ''' <summary>
    ''' uApp.Terminating is a counter: 0 is normal running, above 0 a failure is ending the program.
    ''' </summary>
    Public Enum enumTerminating As Integer
        False_ = 0
        None_ = 0
    End Enum

    ''' <summary>Speech levels, as Speak_it compares them with uUser.Speech (0 silent, 1, 2).</summary>
    Public Enum enumAudit As Integer
        Webspeak = 2
    End Enum

    ''' <summary>An error announcement is heard at every speech level but Mute (0).</summary>
    Public Enum cSpeech As Integer
        Error_ = 2
    End Enum

    ''' <summary>The indexes user32's GetSystemMetrics takes.</summary>
    Public Enum SystemMetrics As Integer
        SM_CXSCREEN = 0
        SM_CYSCREEN = 1
    End Enum
End Module
