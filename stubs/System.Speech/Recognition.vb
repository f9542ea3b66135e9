' Stand-in for Windows' speech recognizer: the microphone is standard input, each line one spoken phrase.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Speech.Recognition.SrgsGrammar

Namespace System.Speech.Recognition
    Public Class Grammar
        Private ReadOnly phrases As IEnumerable(Of String)

        Protected Sub New()
        End Sub

        Public Sub New(srgsDocument As SrgsDocument)
            ' Only the root rule's one-of items count, each matched as one whole phrase; a real
            ' SRGS grammar also accepts sequences and references to other rules.
            phrases = srgsDocument.Root.Elements.SelectMany(Function(o) o.Items)
        End Sub

        ''' <summary>The phrase as the grammar writes it, or Nothing; speech has no case.</summary>
        Friend Overridable Function Match(phrase As String) As String
            Return phrases.FirstOrDefault(Function(p) String.Equals(p, phrase, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class DictationGrammar
        Inherits Grammar

        Friend Overrides Function Match(phrase As String) As String
            Return If(phrase = "", Nothing, phrase)
        End Function
    End Class

    Public Class RecognizedWordUnit
        Public Property Text As String
    End Class

    Public Class RecognitionResult
        Public Property Text As String
        Public Property Words As ReadOnlyCollection(Of RecognizedWordUnit)
    End Class

    Public Class RecognitionEventArgs
        Inherits EventArgs
        Public Property Result As RecognitionResult
    End Class

    Public Class RecognizeCompletedEventArgs
        Inherits EventArgs
    End Class

    Public Class SpeechRecognitionEngine
        Implements IDisposable
        Private ReadOnly grammars As New List(Of Grammar)
        Private microphone As IO.TextReader

        Public Event SpeechRecognized As EventHandler(Of RecognitionEventArgs)
        Public Event RecognizeCompleted As EventHandler(Of RecognizeCompletedEventArgs)

        Public Sub SetInputToDefaultAudioDevice()
            microphone = Console.In
        End Sub

        ''' <summary>Lets go of the microphone.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            microphone = Nothing
        End Sub

        Public Sub LoadGrammar(grammar As Grammar)
            grammars.Add(grammar)
        End Sub

        ''' <summary>Hears one phrase; Nothing when it matches no grammar or the input has ended.</summary>
        Public Function Recognize() As RecognitionResult
            ' With no input set, this throws NullReferenceException, whereas the real engine
            ' throws InvalidOperationException.
            Dim phrase = microphone.ReadLine()
            Return If(phrase Is Nothing, Nothing, Hear(phrase))
        End Function

        Private Function Hear(phrase As String) As RecognitionResult
            Dim heard = phrase.Trim()
            Dim text = grammars.Select(Function(g) g.Match(heard)).FirstOrDefault(Function(t) t IsNot Nothing)
            If text Is Nothing Then Return Nothing
            Dim words = text.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(w) New RecognizedWordUnit With {.Text = w})
            Return New RecognitionResult With {.Text = text, .Words = words.ToList().AsReadOnly()}
        End Function

        ''' <summary>Hears one phrase in the background and raises the events where it was called; nothing once the input has ended.</summary>
        Public Sub RecognizeAsync()
            Dim operation = AsyncOperationManager.CreateOperation(Nothing)
            Dim listener As New Threading.Thread(
                Sub()
                    Dim phrase = microphone.ReadLine()
                    ' When the input has ended, this returns without raising RecognizeCompleted,
                    ' though the real engine raises it to finish every asynchronous recognition.
                    If phrase Is Nothing Then Return
                    Dim result = Hear(phrase)
                    If result IsNot Nothing Then operation.Post(Sub(state) RaiseEvent SpeechRecognized(Me, New RecognitionEventArgs With {.Result = result}), Nothing)
                    operation.PostOperationCompleted(Sub(state) RaiseEvent RecognizeCompleted(Me, New RecognizeCompletedEventArgs()), Nothing)
                End Sub) With {.IsBackground = True}
            listener.Start()
        End Sub
    End Class
End Namespace
