Imports System.IO
Imports System.Threading

''' <summary>
''' Each voice command through the running form. What a command starts is recorded, never run: programs by
''' scripts first on PATH, web addresses by scripts at that relative path in the working folder.
''' </summary>
Public Class VoiceTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for every test, so each test gets a fresh random folder for its
    ''' scripts, the started log and the Chrome files.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly s As Session

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(folder, "bin"))
        ' Putting folder/bin first on PATH, with ':' as the Unix separator, lets Record's scripts
        ' shadow real programs of the same name.
        Environment.SetEnvironmentVariable("PATH", Path.Combine(folder, "bin") & ":" & Environment.GetEnvironmentVariable("PATH"))
        ' On Mono, the local application data folder follows XDG_DATA_HOME, so the Chrome test can
        ' build its install under this folder.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", folder)
        Environment.CurrentDirectory = folder
        ' The environment is set first, and Session's constructor returns only once the greeting
        ' is read, so every test starts with the form listening.
        s = New Session()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The form is closed before the folder goes, and the working directory is moved off the
        ' folder before it is deleted.
        s.Dispose()
        Environment.CurrentDirectory = Path.GetTempPath()
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' Writes a shell script that appends its name and arguments as one line to folder/started. For
    ''' example, "shutdown -s -t 15" logs exactly that line. With under set to "", the script sits
    ''' at the relative path the name forms.
    ''' </summary>
    Private Sub Record(name As String, Optional under As String = "bin")
        Dim script = Path.Combine(folder, under, name)
        Directory.CreateDirectory(Path.GetDirectoryName(script))
        File.WriteAllText(script, $"#!/bin/sh{vbLf}echo '{name}' ""$@"" >> '{folder}/started'{vbLf}")
        ' The test waits for chmod so the script is executable before any command can start it.
        Process.Start("chmod", $"+x ""{script}""").WaitForExit()
    End Sub

    ''' <summary>
    ''' Scripts run as separate processes and may append in any order, so both lists are sorted. The
    ''' wait ends once at least as many lines exist, or after ten seconds, when the comparison then
    ''' fails.
    ''' </summary>
    Private Sub AssertStarted(ParamArray expected As String())
        Dim log = Path.Combine(folder, "started")
        Dim started = Function() If(File.Exists(log), File.ReadAllLines(log), {})
        SpinWait.SpinUntil(Function() started().Length >= expected.Length, 10000)
        Assert.Equal(expected.OrderBy(Function(line) line), started().OrderBy(Function(line) line))
    End Sub

    <Fact>
    Public Sub SmallTalkAndPhrasesOutsideTheGrammar()
        Assert.Equal("yes sir?", s.Say("stan"))
        ' The greeting depends on the hour: at 14:00 the form should answer "good afternoon sir!".
        Dim greeting = If(Now.Hour < 12, "good morning sir!", If(Now.Hour < 18, "good afternoon sir!", "good evening sir!"))
        Assert.Equal({"you are welcome", greeting}, s.Hear("thank you", "Hello Stan"))
        ' A phrase outside the grammar gets no reply, so only the "yes sir?" for the trailing
        ' "stan" comes back, and Hear returns an empty list.
        Assert.Empty(s.Hear("open the pod bay doors"))
    End Sub

    <Fact>
    Public Sub DayTimeAndDate()
        ' The clock is read before and after the phrases, and the test passes if either set
        ' matches, which covers a minute or day change during the call.
        Dim clock = Function() {Today.ToString("dddd"), "sir, its " & Now.ToShortTimeString, "sir, its " & Now.ToShortTimeString, "sir, today is " & Today, "sir, today is " & Today}
        Dim before = clock()
        Dim heard = s.Hear("what's the day", "what's the time", "time", "what's the date", "date")
        Assert.True(heard.SequenceEqual(before) OrElse heard.SequenceEqual(clock()), String.Join(" | ", heard))
    End Sub

    <Fact>
    Public Sub ReadSaysTheClipboard()
        ' The clipboard is set on the form's STA thread, where Windows Forms needs clipboard calls
        ' to run.
        s.OnForm(Sub() Clipboard.SetText("the selected words"))
        Assert.Equal("the selected words", s.Say("read"))
    End Sub

    <Fact>
    Public Sub PowerRunsShutdown()
        Record("shutdown")
        ' This confirms that a PATH lookup reaches the recording script first, so no real shutdown
        ' can run.
        Dim found = Environment.GetEnvironmentVariable("PATH").Split(":"c).Select(Function(dir) Path.Combine(dir, "shutdown")).First(AddressOf File.Exists)
        Assert.Equal(Path.Combine(folder, "bin", "shutdown"), found)
        Assert.Equal({"sir,this computer is going to shutdown in 15 seconds, you can say abort to stop the shutdown process.",
                      "sir,this computer will restart in 15 seconds, you can say abort to stop the restart process",
                      "shutdown process aborted"}, s.Hear("shutdown", "restart", "abort"))
        AssertStarted("shutdown -s -t 15", "shutdown -r -t 15", "shutdown -a")
    End Sub

    <Fact>
    Public Sub DictatedSearchOpensOnePage()
        ' The dictated words join the address with '+', so "red apples" becomes q=red+apples.
        ' "search on ve media" picks Wikipedia.
        Dim pages = {"https://www.google.co.in/#q=red+apples",
                     "http://en.wikipedia.org/w/index.php?search=blue+whales&title=Special%3ASearch&go=Go"}
        For Each page In pages
            Record(page, "")
        Next
        Assert.Equal({"SIR, WHAT CAN I SEARCH on google?", "SIR, WHAT CAN I SEARCH on wikipedia?"},
                     s.Hear("search on google", "red apples", "search on ve media", "blue whales"))
        AssertStarted(pages)
    End Sub

    <Fact>
    Public Sub OpenASite()
        Dim sites = {"https://www.google.com", "https://www.facebook.com", "http://www.wikipedia.com"}
        For Each site In sites
            Record(site, "")
        Next
        ' Matching ignores case, so "VE media" is heard the same as "ve media". Each phrase opens
        ' its site through the script recorded at that address.
        Assert.Equal({"opening google sir", "opening facebook sir", "opening wikipedia sir"}, s.Hear("google", "visible", "VE media"))
        AssertStarted(sites)
    End Sub

    <Fact>
    Public Sub CloseAWindowSendsAltShiftF4()
        For Each phrase In {"close", "exit", "those", "laws"}
            Assert.Equal({"closing sir"}, s.Hear(phrase))
            ' The expected key messages come from SendKeys itself, sending "%+{F4}"
            ' (Alt+Shift+F4), so the test does not hand-write Mono's messages.
            Assert.Equal(s.KeysOf("%+{F4}"), s.KeysSent)
        Next
    End Sub

    <Fact>
    Public Sub KeysAreSentToTheFocusedWindow()
        ' Entries come in pairs: a spoken phrase, then the SendKeys string it must produce.
        Dim keys = {"new folder", "^+n", "task manager", "^+{ESC}", "maximize", "%+ +x", "minimize", "%+ +n",
                    "cut", "^x", "copy", "^c", "paste", "^v", "select all", "^a", "rename", "{F2}", "delete", "{DELETE}",
                    "enter", "{ENTER}", "up", "{UP}", "down", "{DOWN}", "left", "{LEFT}", "right", "{RIGHT}",
                    "backspace", "{BACKSPACE}", "space", " ", "search", "{F3}", "flip", "%{TAB}"}
        For i = 0 To keys.Length - 1 Step 2
            Dim replies = s.Hear(keys(i))
            Assert.Equal(s.KeysOf(keys(i + 1)), s.KeysSent)
            ' Of these phrases, only "search" and "flip" also get a spoken reply.
            Assert.Equal(If(keys(i) = "search", {"SIR, WHAT CAN I SEARCH on the drive?"}, If(keys(i) = "flip", {"flipped sir"}, {})), replies)
        Next
        ' With the form the active window, as a window manager makes it, TAB moves the focus on.
        s.OnForm(Sub() WindowManager.Activate(s.Form.Handle))
        s.Hear("TAB")
        s.OnForm(Sub() Assert.Equal("ABOUT THE MAKER", s.Form.ActiveControl.Text))
    End Sub

    <Fact>
    Public Sub TypingByVoice()
        Record("notepad")
        Assert.Equal({"sir, now you can type!"}, s.Hear("start typing"))
        AssertStarted("notepad")
        ' Some keys are spoken as words, such as 'k' as "kay" and '2' as "to". Every other key is
        ' said as its own character, and each one must give no reply and send just that key.
        Dim spoken As New Dictionary(Of Char, String) From {{"k"c, "kay"}, {"l"c, "el"}, {"p"c, "pee"}, {"t"c, "tea"}, {"z"c, "zed"}, {"2"c, "to"}, {"8"c, "ate"}}
        For Each key In "abcdefghijklmnopqrstuvwxyz0123456789"
            Assert.Empty(s.Hear(If(spoken.ContainsKey(key), spoken(key), key)))
            Assert.Equal(s.KeysOf(key), s.KeysSent)
        Next
    End Sub

    <Fact>
    Public Sub OpenAProgram()
        Record("notepad")
        Record("explorer.exe")
        Assert.Equal({"opening notepad sir", "opening wordpad sir!", "opening MS paint sir!", "opening calculator sir!",
                      "opening sticky notes sir!", "opening command prompt sir!", "opening free cell sir!", "opening hearts sir!",
                      "opening Minesweeper sir!", "opening Solitaire sir!", "opening Spider Solitaire sir!",
                      "opening recycle bin sir!", "opening my computer, sir", "opening my computer, sir"},
                     s.Hear("notepad", "ms word", "ms paint", "cal c", "sticky notes", "CMD", "free cell", "hearts",
                            "Minesweeper", "Solitaire", "Spider Solitaire", "recycle bin", "my computer", "list my drives"))
        ' The log must hold exactly these two lines, so the other commands reply without running
        ' either recorded script.
        AssertStarted("notepad", "explorer.exe shell:RecycleBinFolder")
    End Sub

    <Fact>
    Public Sub ChromeStartsWhenInstalled()
        Dim chrome = Path.Combine(folder, "Google", "Chrome")
        ' The three stages are no Chrome folder, a folder without chrome.exe, and an empty
        ' chrome.exe. Only the last stage starts it, and it needs nothing more than the file to
        ' exist.
        Assert.Equal({"sir, google chrome is either not installed or not there!"}, s.Hear("chrome"))
        Directory.CreateDirectory(Path.Combine(chrome, "Application"))
        Assert.Equal({"sir, google chrome is either not installed or not there!"}, s.Hear("chrome"))
        File.WriteAllText(Path.Combine(chrome, "Application", "chrome.exe"), "")
        ' The log lines show that Chrome is started by the name chrome.exe, found through PATH, so
        ' the recorded script stands in for it.
        Record("chrome.exe")
        Assert.Empty(s.Hear("chrome", "google chrome"))
        AssertStarted("chrome.exe", "chrome.exe")
    End Sub
End Class

''' <summary>Marks a window active on the X display, as a window manager does.</summary>
Friend Class WindowManager
    Private Declare Function XOpenDisplay Lib "libX11" (name As IntPtr) As IntPtr
    Private Declare Function XDefaultRootWindow Lib "libX11" (display As IntPtr) As IntPtr
    Private Declare Function XInternAtom Lib "libX11" (display As IntPtr, name As String, onlyIfExists As Boolean) As IntPtr
    ''' <summary>
    ''' data is passed ByRef so that Xlib reads the window handle as the single item of the
    ''' property.
    ''' </summary>
    Private Declare Function XChangeProperty Lib "libX11" (display As IntPtr, window As IntPtr, [property] As IntPtr, type As IntPtr, format As Integer, mode As Integer, ByRef data As IntPtr, count As Integer) As Integer
    Private Declare Function XCloseDisplay Lib "libX11" (display As IntPtr) As Integer
    ''' <summary>
    ''' This is the predefined X atom for the WINDOW property type.
    ''' </summary>
    Private Const XA_WINDOW = 33

    Public Shared Sub Activate(window As IntPtr)
        Dim display = XOpenDisplay(IntPtr.Zero)
        ' Format 32 with count 1 stores one window id, and mode 0 replaces any earlier value of
        ' the property.
        XChangeProperty(display, XDefaultRootWindow(display), XInternAtom(display, "_NET_ACTIVE_WINDOW", False), New IntPtr(XA_WINDOW), 32, 0, window, 1)
        ' Closing the display flushes the queued XChangeProperty request to the X server.
        XCloseDisplay(display)
    End Sub
End Class
