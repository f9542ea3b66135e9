' Stand-in for Windows' speech synthesizer: the speaker is standard output, one line a reply.
Namespace System.Speech.Synthesis
    Public Class SpeechSynthesizer
        Public Sub SpeakAsync(textToSpeak As String)
            Console.WriteLine(textToSpeak)
        End Sub
    End Class
End Namespace
