Imports System.Reflection
Imports System.Threading

''' <summary>
''' Each test starts the form in its own Session and disposes it at the end of the Using block,
''' which closes the window if it is still open.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub StartShowsTheWindowGreetsAndKeepsListening()
        Using s As New Session()
            Assert.Equal("hello! Now i am ready to listen to your commands", s.Greeting)
            ' The form's properties are read through Invoke because the form lives on Session's
            ' own UI thread.
            s.OnForm(Sub()
                         Assert.Equal("S.T.A.N", s.Form.Text)
                         ' Designed for a 6x13 font, the window scales to the font Mono has here.
                         Dim font = s.Form.CurrentAutoScaleDimensions
                         ' For example, with a 7x15 font the expected client size is CInt(260*7/6)
                         ' = 303 by CInt(316*15/13) = 365.
                         Assert.Equal(New Drawing.Size(CInt(260 * font.Width / 6), CInt(316 * font.Height / 13)), s.Form.ClientSize)
                         Assert.Equal(Drawing.Color.White, s.Form.BackColor)
                         Assert.NotNull(s.Form.BackgroundImage)
                         Assert.NotNull(s.Form.Icon)
                         ' The buttons are compared in the order of the form's Controls
                         ' collection, so their order matters as well as their captions.
                         Assert.Equal({"ABOUT S.T.A.N", "ABOUT THE MAKER", "EXIT"}, s.Form.Controls.OfType(Of Button).Select(Function(b) b.Text))
                     End Sub)
            ' The form keeps listening after answering a phrase, so a second phrase still gets its
            ' own reply.
            Assert.Equal("you are welcome", s.Say("thank you"))
            Assert.Equal("yes sir?", s.Say("stan"))
        End Using
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindow()
        Using s As New Session()
            ' Click only posts the click with BeginInvoke, and Ended then waits up to ten seconds
            ' for Application.Run to return.
            s.Click("EXIT")
            Assert.True(s.Ended())
        End Using
    End Sub

    <Fact>
    Public Sub AboutTheMakerShowsTheMessage()
        Using s As New Session()
            Dim click = s.Click("ABOUT THE MAKER")
            Dim message As Object = Nothing
            ' The message box is modal, so the posted click does not finish until it closes. The
            ' loop polls the form's thread for a second open form, reads its text from the private
            ' msgbox_text field and closes it.
            SpinWait.SpinUntil(Function()
                                   s.OnForm(Sub()
                                                Dim box = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f IsNot s.Form)
                                                If box Is Nothing Then Return
                                                message = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
                                                box.Close()
                                            End Sub)
                                   Return message IsNot Nothing
                               End Function, 10000)
            Assert.Equal("Made By JOHN DOE A.K.A Mr. JD!", message)
            ' Closing the box lets PerformClick return, which completes the BeginInvoke that Click
            ' started.
            Assert.True(click.AsyncWaitHandle.WaitOne(10000))
        End Using
    End Sub

    <Fact>
    Public Sub AboutStanSaysTheIntroduction()
        Using s As New Session()
            s.Click("ABOUT S.T.A.N")
            ' The synthesizer writes the introduction to standard output, which Session captures
            ' as the next reply.
            Assert.Equal("Hello there, i am stan, an artificial intelligence program created by mr. john doe and mr. richard roe", s.Reply())
        End Using
    End Sub
End Class
