' A voice-command form: when it loads it builds a fixed list of spoken phrases, points the shared
' recognizer at the default microphone and starts listening. Each recognized phrase reaches the
' SpeechRecognized handler, where an If/ElseIf chain compares the whole text and then speaks a
' reply, sends keystrokes to the focused window, or starts a program, page or shutdown command.
' Recognition runs one phrase at a time, and the RecognizeCompleted handler starts it again, which
' keeps the form listening. The two search commands briefly use a second engine with a dictation
' grammar, so they can take free speech that the fixed list would reject.
Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Threading.Tasks
Imports Microsoft.VisualBasic.FileIO
Imports System.Speech.Synthesis
Imports System.Speech.Recognition
Public Class STAN
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can bind its RecognizeCompleted and
    ''' SpeechRecognized events. The load handler, the restart handler and the dispatcher all use
    ''' this one engine.
    ''' </summary>
    Private WithEvents reco As SpeechRecognitionEngine = New SpeechRecognitionEngine()
    Private Sub bye_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bye.Click
        Me.Close()
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        MsgBox("Made By JOHN DOE A.K.A Mr. JD!")
    End Sub
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' The order matters: the input device and grammar are set before RecognizeAsync, because the
    ''' engine can only listen once a grammar is loaded.
    ''' </summary>
    Private Sub STAN_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' SpeakAsync returns at once, so the greeting plays while the grammar is still being
        ' built.
        Dim speak As New SpeechSynthesizer
        speak.SpeakAsync("hello! Now i am ready to listen to your commands")
        reco.SetInputToDefaultAudioDevice()
        Dim gd As New System.Speech.Recognition.SrgsGrammar.SrgsDocument
        Dim r As New System.Speech.Recognition.SrgsGrammar.SrgsRule("color")
        ' Each entry must equal the text tested by a branch in the SpeechRecognized handler,
        ' because that handler compares whole strings. A phrase listed here with no matching
        ' branch is heard and then ignored. Spellings such as "kay", "pee", "to" and "ate" are the
        ' spoken forms that the handler turns into single characters.
        Dim commands As New System.Speech.Recognition.SrgsGrammar.SrgsOneOf(New String() {"thank you", "read", "shutdown", "restart", "abort", "search on google", "search on ve media", "what's the day", "hello stan", "visible", "those", "laws", "exit", "VE media", "time", "cut", "what's the time", "time", "what's the date", "date", "google", "task manager", "new folder", "minimize", "maximize", "TAB", "copy", "paste", "select all", "search", "delete", "rename", "space", "up", "down", "left", "right", "enter", "backspace", "start typing", "a", "b", "c", "d", "e", "f", "g", "h", "i", "j", "kay", "el", "m", "n", "o", "pee", "q", "r", "s", "tea", "u", "v", "w", "x", "y", "zed", "0", "1", "to", "3", "4", "5", "6", "7", "ate", "9", "close", "flip", "ms word", "Spider Solitaire", "notepad", "Solitaire", "Minesweeper", "hearts", "free cell", "sticky notes", "cal c", "ms paint", "stan", "CMD", "chrome", "recycle bin", "google chrome", "my computer", "list my drives"})
        r.Add(commands)
        gd.Rules.Add(r)
        ' Making this rule the root means each utterance is matched against the one-of list, so a
        ' result holds exactly one listed phrase.
        gd.Root = r
        reco.LoadGrammar(New Grammar(gd))
        ' With no argument, RecognizeAsync stops after a single result and then raises
        ' RecognizeCompleted.
        reco.RecognizeAsync()
    End Sub
    Private Sub reco_RecognizeCompleted(ByVal sender As Object, ByVal e As System.Speech.Recognition.RecognizeCompletedEventArgs) Handles reco.RecognizeCompleted
        ' Starting again here is what keeps the form listening. Without it only the first command
        ' after loading would be handled.
        reco.RecognizeAsync()
    End Sub

    ''' <summary>
    ''' Each branch makes its own SpeechSynthesizer and speaks without waiting, so the reply can
    ''' overlap the keystrokes or program start that follow it. Text that matches no branch falls
    ''' through and does nothing.
    ''' </summary>
    Private Sub reco_SpeechRecognized(ByVal sender As Object, ByVal e As System.Speech.Recognition.RecognitionEventArgs) Handles reco.SpeechRecognized

        Dim speaktext As String
        speaktext = e.Result.Text

        If speaktext = "thank you" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("you are welcome")


        ElseIf speaktext = "read" Then
            Dim speak As New SpeechSynthesizer
            ' SendWait returns once the keys are sent, and the focused window copies after that, so
            ' the clipboard is read again until it changes, for a second at most, as the copy may
            ' leave it as it was.
            Dim before As String = My.Computer.Clipboard.GetText
            ' SendWait is used here rather than Send because the clipboard is read right after
            ' this call.
            SendKeys.SendWait("^c")
            Dim Paste As String
            Paste = My.Computer.Clipboard.GetText
            For i = 1 To 20
                If Paste <> before Then Exit For
                Threading.Thread.Sleep(50)
                Paste = My.Computer.Clipboard.GetText
            Next
            ' If the clipboard never changes within the 20 tries of 50 ms, Paste still holds the
            ' earlier clipboard text, and that text is spoken.
            speak.SpeakAsync(Paste)


        ElseIf speaktext = "restart" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("sir,this computer will restart in 15 seconds, you can say abort to stop the restart process")
            ' "-r -t 15" asks Windows to restart after a 15-second delay. The "abort" branch can
            ' cancel it during that delay.
            System.Diagnostics.Process.Start("shutdown", "-r -t 15")

        ElseIf speaktext = "shutdown" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("sir,this computer is going to shutdown in 15 seconds, you can say abort to stop the shutdown process.")
            ' "-s" powers off instead of restarting, with the same 15-second delay that "abort"
            ' can cancel.
            System.Diagnostics.Process.Start("shutdown", "-s -t 15")


        ElseIf speaktext = "abort" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("shutdown process aborted")
            ' "-a" cancels a pending shutdown or restart, so it only has an effect while one of
            ' the 15-second timers above is still running.
            System.Diagnostics.Process.Start("shutdown", "-a")


        ElseIf speaktext = "search on google" Then
            Dim searchUrl As String
            searchUrl = "https://www.google.co.in/#q="
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("SIR, WHAT CAN I SEARCH on google?")
            ' A separate engine with a dictation grammar is needed because the main grammar
            ' accepts only the fixed phrases. Recognize runs synchronously, so this handler waits
            ' here until the user has spoken or the engine gives up.
            Dim rec As New SpeechRecognitionEngine()
            Dim dict As New DictationGrammar
            rec.SetInputToDefaultAudioDevice()
            rec.LoadGrammar(dict)
            Dim result As RecognitionResult = rec.Recognize
            ' The engine is disposed as soon as the result is taken, which releases its use of the
            ' microphone before the browser opens.
            rec.Dispose()
            ' Recognize gives Nothing when no words were heard, and then no search opens.
            If result Is Nothing Then Return
            Dim query As String = ""
            ' The words are joined with "+" into one query, so saying "red apples" opens a single
            ' search page for both.
            For Each w As RecognizedWordUnit In result.Words
                query = If(query = "", w.Text, query + "+" + w.Text)
            Next
            Process.Start(searchUrl + query)


        ElseIf speaktext = "search on ve media" Then
            Dim searchUrl As String
            searchUrl = "http://en.wikipedia.org/w/index.php?search="
            Dim searchSuffix As String
            searchSuffix = "&title=Special%3ASearch&go=Go"
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("SIR, WHAT CAN I SEARCH on wikipedia?")
            Dim rec As New SpeechRecognitionEngine()
            Dim dict As New DictationGrammar
            rec.SetInputToDefaultAudioDevice()
            rec.LoadGrammar(dict)
            Dim result As RecognitionResult = rec.Recognize
            rec.Dispose()
            If result Is Nothing Then Return
            ' With the same joining as the search above, hearing "solar system" gives the query
            ' "solar+system".
            Dim query As String = ""
            For Each w As RecognizedWordUnit In result.Words
                query = If(query = "", w.Text, query + "+" + w.Text)
            Next
            ' The words go between the search prefix and the fixed suffix, giving one page.
            Process.Start(searchUrl + query + searchSuffix)

        ElseIf speaktext = "what's the day" Then
            Dim speak As New SpeechSynthesizer
            ' "dddd" is the full weekday name in the current culture, for example "Monday".
            speak.SpeakAsync(Date.Today.ToString("dddd"))

        ElseIf speaktext = "hello stan" Then
            ' Together the three ranges cover hours 0 to 23, so exactly one greeting is spoken.
            ' For example, 14:30 has Hour 14, which picks the afternoon reply.
            If Now.Hour >= 0 And Now.Hour < 12 Then
                Dim speak As New SpeechSynthesizer
                speak.SpeakAsync("good morning sir!")
            ElseIf Now.Hour >= 12 And Now.Hour < 18 Then
                Dim speak As New SpeechSynthesizer
                speak.SpeakAsync("good afternoon sir!")
            ElseIf Now.Hour >= 18 And Now.Hour < 24 Then
                Dim speak As New SpeechSynthesizer
                speak.SpeakAsync("good evening sir!")
            End If
        ElseIf speaktext = "visible" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("opening facebook sir")
            Process.Start("https://www.facebook.com")

        ElseIf speaktext = "exit" Then
            ' In SendKeys "%" is Alt and "+" is Shift, so this sends Alt+Shift+F4 to the
            ' foreground window. "those", "laws" and "close" send the same keys.
            SendKeys.Send("%+{F4}")
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("closing sir")
        ElseIf speaktext = "those" Then
            SendKeys.Send("%+{F4}")
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("closing sir")
        ElseIf speaktext = "laws" Then
            SendKeys.Send("%+{F4}")
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("closing sir")


        ElseIf speaktext = "VE media" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("opening wikipedia sir")
            Process.Start("http://www.wikipedia.com")
        ElseIf speaktext = "what's the time" Then
            Dim speak As New SpeechSynthesizer
            ' The time follows the current culture's short pattern, for example "3:45 PM".
            speak.SpeakAsync("sir, its " + Date.Now.ToShortTimeString)
        ElseIf speaktext = "time" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("sir, its " + Date.Now.ToShortTimeString)
        ElseIf speaktext = "what's the date" Then
            Dim today As Date
            ' DateValue keeps only the date part. When the result is joined to the string, VB
            ' turns a date whose time is midnight into just the short date, so no time is spoken.
            today = DateValue(Now)
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("sir, today is " + today)
        ElseIf speaktext = "date" Then
            Dim today As Date
            today = DateValue(Now)
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("sir, today is " + today)
        ElseIf speaktext = "google" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("opening google sir")
            Process.Start("https://www.google.com")

        ElseIf speaktext = "new folder" Then
            ' Ctrl+Shift+N goes to whichever window has focus, so a folder is only created when a
            ' file window is in front.
            SendKeys.Send("^+n")

        ElseIf speaktext = "task manager" Then
            ' Ctrl+Shift+Esc, with "^" as Ctrl.
            SendKeys.Send("^+{ESC}")


        ElseIf speaktext = "maximize" Then
            ' "%+ " holds Alt and Shift with Space, and "+x" then sends Shift+X. The minimize
            ' branch does the same but ends with Shift+N.
            SendKeys.Send("%+ +x")

        ElseIf speaktext = "minimize" Then
            SendKeys.Send("%+ +n")
        ElseIf speaktext = "TAB" Then
            SendKeys.Send("{TAB}")
        ElseIf speaktext = "cut" Then
            SendKeys.Send("^x")
        ElseIf speaktext = "copy" Then
            SendKeys.Send("^c")

        ElseIf speaktext = "paste" Then
            SendKeys.Send("^v")

        ElseIf speaktext = "select all" Then
            SendKeys.Send("^a")
        ElseIf speaktext = "search" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("SIR, WHAT CAN I SEARCH on the drive?")
            ' F3 is sent straight after the spoken question, without waiting for the speech to
            ' end.
            SendKeys.Send("{F3}")
        ElseIf speaktext = "space" Then
            SendKeys.Send(" ")
        ElseIf speaktext = "rename" Then
            SendKeys.Send("{F2}")
        ElseIf speaktext = "delete" Then
            SendKeys.Send("{DELETE}")
        ElseIf speaktext = "enter" Then
            SendKeys.Send("{ENTER}")
        ElseIf speaktext = "down" Then
            SendKeys.Send("{DOWN}")
        ElseIf speaktext = "up" Then
            SendKeys.Send("{UP}")
        ElseIf speaktext = "left" Then
            SendKeys.Send("{LEFT}")
        ElseIf speaktext = "right" Then
            SendKeys.Send("{RIGHT}")
        ElseIf speaktext = "backspace" Then
            SendKeys.Send("{BACKSPACE}")
        ElseIf speaktext = "start typing" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("sir, now you can type!")
            ' The program is only started here. Typing into it depends on the single-letter
            ' branches below, which send keys to whichever window has focus.
            Process.Start("notepad")
        ElseIf speaktext = "a" Then
            ' Each letter branch types one character with Send, which returns without waiting for
            ' the keystroke to be processed. The spoken forms "kay", "el", "pee", "tea" and "zed"
            ' send k, l, p, t and z.
            SendKeys.Send("a")

        ElseIf speaktext = "b" Then
            SendKeys.Send("b")

        ElseIf speaktext = "c" Then
            SendKeys.Send("c")

        ElseIf speaktext = "d" Then
            SendKeys.Send("d")
        ElseIf speaktext = "e" Then
            SendKeys.Send("e")

        ElseIf speaktext = "f" Then
            SendKeys.Send("f")

        ElseIf speaktext = "g" Then
            SendKeys.Send("g")

        ElseIf speaktext = "h" Then
            SendKeys.Send("h")

        ElseIf speaktext = "i" Then
            SendKeys.Send("i")
        ElseIf speaktext = "j" Then
            SendKeys.Send("j")
        ElseIf speaktext = "kay" Then
            SendKeys.Send("k")
        ElseIf speaktext = "el" Then
            SendKeys.Send("l")
        ElseIf speaktext = "m" Then
            SendKeys.Send("m")
        ElseIf speaktext = "n" Then
            SendKeys.Send("n")
        ElseIf speaktext = "o" Then
            SendKeys.Send("o")
        ElseIf speaktext = "pee" Then
            SendKeys.Send("p")
        ElseIf speaktext = "q" Then
            SendKeys.Send("q")
        ElseIf speaktext = "r" Then
            SendKeys.Send("r")
        ElseIf speaktext = "s" Then
            SendKeys.Send("s")
        ElseIf speaktext = "tea" Then
            SendKeys.Send("t")
        ElseIf speaktext = "u" Then
            SendKeys.Send("u")
        ElseIf speaktext = "v" Then
            SendKeys.Send("v")
        ElseIf speaktext = "w" Then
            SendKeys.Send("w")
        ElseIf speaktext = "x" Then
            SendKeys.Send("x")
        ElseIf speaktext = "y" Then
            SendKeys.Send("y")
        ElseIf speaktext = "zed" Then
            SendKeys.Send("z")
        ElseIf speaktext = "1" Then
            ' Digits work the same way, with "to" sending 2 and "ate" sending 8, as the grammar
            ' lists those spoken forms.
            SendKeys.Send("1")
        ElseIf speaktext = "to" Then
            SendKeys.Send("2")
        ElseIf speaktext = "3" Then
            SendKeys.Send("3")
        ElseIf speaktext = "4" Then
            SendKeys.Send("4")
        ElseIf speaktext = "5" Then
            SendKeys.Send("5")
        ElseIf speaktext = "6" Then
            SendKeys.Send("6")
        ElseIf speaktext = "7" Then
            SendKeys.Send("7")
        ElseIf speaktext = "ate" Then
            SendKeys.Send("8")
        ElseIf speaktext = "9" Then
            SendKeys.Send("9")
        ElseIf speaktext = "0" Then
            SendKeys.Send("0")
        ElseIf speaktext = "flip" Then
            ' Alt+Tab switches to the window used before this one.
            SendKeys.Send("%{TAB}")
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("flipped sir")

        ElseIf speaktext = "notepad" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("opening notepad sir")
            System.Diagnostics.Process.Start("notepad")
        ElseIf speaktext = "close" Then
            SendKeys.Send("%+{F4}")
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("closing sir")
        ElseIf speaktext = "free cell" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("opening free cell sir!")
            ' The game branches start Start Menu entries by their full path. Each one opens only
            ' if an item exists under that name in that folder.
            Process.Start("C:\ProgramData\Microsoft\Windows\Start Menu\Programs\Games\FreeCell")
        ElseIf speaktext = "hearts" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("opening hearts sir!")
            Process.Start("C:\ProgramData\Microsoft\Windows\Start Menu\Programs\Games\Hearts")
        ElseIf speaktext = "Minesweeper" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("opening Minesweeper sir!")
            Process.Start("C:\ProgramData\Microsoft\Windows\Start Menu\Programs\Games\Minesweeper")
        ElseIf speaktext = "Solitaire" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("opening Solitaire sir!")
            Process.Start("C:\ProgramData\Microsoft\Windows\Start Menu\Programs\Games\Solitaire")
        ElseIf speaktext = "Spider Solitaire" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("opening Spider Solitaire sir!")
            Process.Start("C:\ProgramData\Microsoft\Windows\Start Menu\Programs\Games\Spider Solitaire")
        ElseIf speaktext = "ms word" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("opening wordpad sir!")
            Process.Start("C:\Program Files\Microsoft Office\Office15\WINWORD.EXE")
        ElseIf speaktext = "ms paint" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("opening MS paint sir!")
            ' The tool branches from here on launch executables by absolute path under the Windows
            ' folder.
            Process.Start("C:\Windows\System32\mspaint.exe")
        ElseIf speaktext = "cal c" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("opening calculator sir!")
            Process.Start("C:\Windows\System32\calc.exe")
        ElseIf speaktext = "sticky notes" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("opening sticky notes sir!")
            Process.Start("C:\Windows\System32\StikyNot.exe")
        ElseIf speaktext = "recycle bin" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("opening recycle bin sir!")
            ' The shell's own name for the bin opens it for whoever is signed in, on any machine.
            Process.Start("explorer.exe", "shell:RecycleBinFolder")
        ElseIf speaktext = "stan" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("yes sir?")
        ElseIf speaktext = "google chrome" Then

            Dim p As String
            ' The check looks only in the current user's local application data folder. It decides
            ' between launching and the spoken message.
            p = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Google\Chrome")

            ' GetFiles throws when the folder is missing, and then no chrome.exe is found.
            Dim EXEs = If(IO.Directory.Exists(p), My.Computer.FileSystem.GetFiles(p, FileIO.SearchOption.SearchAllSubDirectories, "chrome.exe").ToArray(), New String() {})

            ' Count works on the array through LINQ. The start call below passes the bare file
            ' name and leaves it to the shell to resolve.
            If EXEs.Count > 0 Then
                System.Diagnostics.Process.Start("chrome.exe")
            Else
                Dim speak As New SpeechSynthesizer
                speak.SpeakAsync("sir, google chrome is either not installed or not there!")
            End If
        ElseIf speaktext = "chrome" Then

            Dim p As String
            ' Same check as the branch above, so both spoken names behave the same way.
            p = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Google\Chrome")

            ' GetFiles throws when the folder is missing, and then no chrome.exe is found.
            Dim EXEs = If(IO.Directory.Exists(p), My.Computer.FileSystem.GetFiles(p, FileIO.SearchOption.SearchAllSubDirectories, "chrome.exe").ToArray(), New String() {})

            If EXEs.Count > 0 Then
                System.Diagnostics.Process.Start("chrome.exe")
            Else
                Dim speak As New SpeechSynthesizer
                speak.SpeakAsync("sir, google chrome is either not installed or not there!")
            End If
        ElseIf speaktext = "my computer" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("opening my computer, sir")
            ' Starting explorer with no arguments opens a new file window. "list my drives" below
            ' does the same thing.
            Process.Start("C:\Windows\explorer.exe")
        ElseIf speaktext = "list my drives" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("opening my computer, sir")
            Process.Start("C:\Windows\explorer.exe")

        ElseIf speaktext = "CMD" Then
            Dim speak As New SpeechSynthesizer
            speak.SpeakAsync("opening command prompt sir!")
            Process.Start("C:\Windows\System32\cmd.exe")
        End If
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Dim intro As New SpeechSynthesizer
        ' Speaks a fixed introduction whenever the button is clicked, without using the
        ' recognizer.
        intro.SpeakAsync("Hello there, i am stan, an artificial intelligence program created by mr. john doe and mr. richard roe")
    End Sub

    Private Sub Button2_Click_1(sender As System.Object, e As System.EventArgs)
        ' A dictation test: it speaks "testing", waits for one utterance on a new engine, and then
        ' shows each recognized word in its own message box.
        Dim speak As New SpeechSynthesizer
        speak.SpeakAsync("testing")
        Dim rec As New SpeechRecognitionEngine()
        Dim dict As New DictationGrammar
        Dim result As RecognitionResult
        rec.SetInputToDefaultAudioDevice()
        rec.LoadGrammar(dict)
        result = rec.Recognize
        For Each w As RecognizedWordUnit In result.Words
            MsgBox(w.Text)
        Next
    End Sub
End Class
