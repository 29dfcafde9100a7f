' Stand-in for System.Speech.Synthesis (not in Mono): a speech device that writes each text it is
' asked to say to standard output, one line an utterance. Only the members the program calls.
Namespace Global.System.Speech.Synthesis

    Public Enum VoiceGender
        NotSet = 0
        Male = 1
        Female = 2
        Neutral = 3
    End Enum

    Public Enum VoiceAge
        NotSet = 0
        Adult = 30
    End Enum

    Public Class VoiceInfo
        Public ReadOnly Property Name As String = "Standard output"
        Public ReadOnly Property Id As String = "Standard output"
        Public ReadOnly Property Description As String = "Writes what it is asked to say to standard output."
        Public ReadOnly Property Culture As Global.System.Globalization.CultureInfo = Global.System.Globalization.CultureInfo.CurrentCulture
        Public ReadOnly Property Age As VoiceAge = VoiceAge.Adult
        Public ReadOnly Property Gender As VoiceGender = VoiceGender.Female
        Public ReadOnly Property AdditionalInfo As New Dictionary(Of String, String)
    End Class

    Public Class InstalledVoice
        Public ReadOnly Property VoiceInfo As New VoiceInfo
        Public Property Enabled As Boolean = True
    End Class

    Public Class SpeechSynthesizer
        Implements IDisposable

        Private ReadOnly mVoices As New List(Of InstalledVoice) From {New InstalledVoice}

        ''' <summary>
        ''' These are stored unchecked; the real synthesizer rejects Volume outside 0 to 100 and
        ''' Rate outside -10 to 10.
        ''' </summary>
        Public Property Volume As Integer = 100
        Public Property Rate As Integer = 0
        Public ReadOnly Property Voice As VoiceInfo = mVoices(0).VoiceInfo

        Public Function GetInstalledVoices() As ObjectModel.ReadOnlyCollection(Of InstalledVoice)
            Return mVoices.AsReadOnly
        End Function

        Public Sub SelectVoice(name As String)
            If Not mVoices.Exists(Function(v) v.VoiceInfo.Name = name) Then
                Throw New ArgumentException("Cannot set voice. No matching voice is installed or the voice was disabled.")
            End If
        End Sub

        Public Sub Speak(textToSpeak As String)
            Console.Out.WriteLine(textToSpeak)
            Console.Out.Flush()
        End Sub

        Public Sub SpeakAsync(textToSpeak As String)
            ' This returns only after writing, unlike the real method, which queues the text and
            ' returns at once.
            Speak(textToSpeak)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
