Imports System.Collections.Concurrent
Imports System.IO
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The form STAN as the program starts it, with phrases typed to the speech stand-in's standard
''' input, its replies read from standard output and the keys it sends recorded. Mono posts the
''' form's callbacks to the thread that made the first form, so every session runs there in turn.
''' </summary>
Public NotInheritable Class Session
    Implements IDisposable

    Public Form As STAN
    Public ReadOnly Greeting As String
    ''' <summary>What SendKeys sent for the phrases last heard.</summary>
    Public KeysSent As Object()
    Private ReadOnly phrases As New BlockingCollection(Of String)
    Private ReadOnly replies As New BlockingCollection(Of String)
    Private ReadOnly closed As New ManualResetEventSlim()
    Private Shared ReadOnly sent As New List(Of Object)
    Private Shared ReadOnly starts As New BlockingCollection(Of Session)

    Shared Sub New()
        GetType(SendKeys).GetField("keys", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, New KeyRecorder())
        Dim ui As New Thread(Sub()
                                 For Each session In starts.GetConsumingEnumerable()
                                     session.Form = New STAN()
                                     Application.Run(session.Form)
                                     session.closed.Set()
                                 Next
                             End Sub) With {.IsBackground = True}
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
    End Sub

    Public Sub New()
        Console.SetIn(New Microphone With {.Phrases = phrases})
        Console.SetOut(New Speaker With {.Replies = replies})
        starts.Add(Me)
        Greeting = Reply()
    End Sub

    Public Sub Type(phrase As String)
        phrases.Add(phrase)
    End Sub

    ''' <summary>The next reply, or Nothing when none comes.</summary>
    Public Function Reply() As String
        Dim line As String = Nothing
        replies.TryTake(line, 10000)
        Return line
    End Function

    Public Function Say(phrase As String) As String
        Type(phrase)
        Return Reply()
    End Function

    ''' <summary>Says the phrases, then "stan", and returns every reply before its "yes sir?".</summary>
    Public Function Hear(ParamArray said As String()) As List(Of String)
        sent.Clear()
        For Each phrase In said.Concat({"stan"})
            Type(phrase)
        Next
        Dim heard As New List(Of String)
        Dim line = Reply()
        Do Until line = "yes sir?"
            Assert.NotNull(line)
            heard.Add(line)
            line = Reply()
        Loop
        KeysSent = sent.ToArray()
        Return heard
    End Function

    ''' <summary>What SendKeys sends for the key string.</summary>
    Public Function KeysOf(keys As String) As Object()
        OnForm(Sub()
                   sent.Clear()
                   SendKeys.Send(keys)
               End Sub)
        Return sent.ToArray()
    End Function

    Public Function Click(button As String) As IAsyncResult
        Return Form.BeginInvoke(Sub() Form.Controls.OfType(Of Button).Single(Function(b) b.Text = button).PerformClick())
    End Function

    Public Sub OnForm(action As Action)
        Form.Invoke(action)
    End Sub

    Public Function Ended() As Boolean
        Return closed.Wait(10000)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        phrases.CompleteAdding()
        If Not closed.IsSet Then Form.BeginInvoke(Sub() Form.Close())
        Assert.True(Ended())
    End Sub

    Private Class Microphone
        Inherits TextReader
        Public Phrases As BlockingCollection(Of String)

        Public Overrides Function ReadLine() As String
            Dim phrase As String = Nothing
            Return If(Phrases.TryTake(phrase, Timeout.Infinite), phrase, Nothing)
        End Function
    End Class

    Private Class Speaker
        Inherits TextWriter
        Public Replies As BlockingCollection(Of String)

        Public Overrides ReadOnly Property Encoding As Text.Encoding = Text.Encoding.UTF8

        Public Overrides Sub WriteLine(value As String)
            Replies.Add(value)
        End Sub
    End Class

    ''' <summary>Takes the place of SendKeys' queue of key messages and records each one.</summary>
    Private Class KeyRecorder
        Inherits Collections.Queue

        Public Overrides Sub Enqueue(message As Object)
            sent.Add(message)
            MyBase.Enqueue(message)
        End Sub
    End Class
End Class
