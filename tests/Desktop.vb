' What the tests do as a user would, on the X display and the update server stand-in that stubs/env.sh
' starts: windows of other programs, the pointer and keys through xdotool, what the X server holds.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Desktop
    Public ReadOnly Build As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly ServerFolder As String = Path.GetFullPath(Path.Combine(Build, "..", "..", "..", "..", "stubs", "server", "www"))
    Private ReadOnly copies As New List(Of String)

    Function Run(ByVal command As String, ByVal arguments As String) As String
        Dim info As New ProcessStartInfo(command, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p = Process.Start(info)
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output.Trim()
        End Using
    End Function

    ' Waits, running this thread's forms and timers, until the condition holds.
    Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 15) As Boolean
        Dim deadline = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > deadline Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    ' The visible top-level windows titled title (a regular expression).
    Function Windows(ByVal title As String) As String()
        Dim root = Run("xdotool", "search --maxdepth 0 --name """"")
        Return Run("xdotool", "search --onlyvisible --maxdepth 1 --name ""^" & title & "$""").Split(CChar(vbLf)).Except({root, ""}).ToArray()
    End Function

    Function WindowId(ByVal title As String) As String
        Assert.True(WaitFor(Function() Windows(title).Any()), "no window " & title)
        Return Windows(title).First()
    End Function

    ' The window that a click at x, y reaches.
    Function WindowAt(ByVal x As Integer, ByVal y As Integer) As String
        Return Run("xdotool", "mousemove " & x & " " & y & " getmouselocation --shell").Split(CChar(vbLf)).Last().Replace("WINDOW=", "")
    End Function

    ' Another program's window to target, with no buttons: 300x100 at 500,400.
    Function StartTarget(ByVal title As String) As Process
        Dim target = Process.Start("xmessage", "-buttons """" -title " & title & " -geometry 300x100+500+400 target")
        WindowId(title)
        Return target
    End Function

    Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return DirectCast(form.Controls.Find(name, True)(0), T)
    End Function

    ' Shows Fix Wnd and targets the window at 600,420: "Target a window", then a Shift-click there.
    Function TargetedForm() As Fix_Window.Form1
        Dim form As New Fix_Window.Form1
        form.Show()
        Find(Of Button)(form, "Button1").PerformClick()
        Run("xdotool", "mousemove 600 420 keydown shift mousedown 1")
        WaitFor(Function() Find(Of Button)(form, "Button1").Enabled)
        Run("xdotool", "mouseup 1 keyup shift")
        Return form
    End Function

    ' A message box shows in the middle of the screen; the pointer on it, a key goes to it.
    Sub PressOnMessage(ByVal key As String)
        Run("xdotool", "mousemove 512 384 key " & key)
    End Sub

    ' Answers each message box of this process that shows while action runs, with Return (its default
    ' button); returns their texts.
    Function AnswerMessages(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String), answered As New List(Of Form)
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, Sub()
                                   For Each box In Application.OpenForms.OfType(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible).ToList()
                                       If Not answered.Contains(box) Then
                                           answered.Add(box)
                                           texts.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                                       End If
                                       PressOnMessage("Return")
                                   Next
                               End Sub
        timer.Start()
        action()
        timer.Dispose()
        Return texts
    End Function

    ' Waits for a message box of another process, titled title, and answers it with a key.
    Sub AnswerMessage(ByVal title As String, ByVal key As String)
        Dim box = WindowId(title)
        Threading.Thread.Sleep(300)
        PressOnMessage(key)
        Assert.True(WaitFor(Function() Not Windows(title).Contains(box)))
    End Sub

    ' Clicks the update button of the program running as its own process, where the form places it.
    Sub ClickUpdateButton()
        Dim window = WindowId("Fix Wnd"), place As Drawing.Point
        Using form As New Fix_Window.Form1
            form.Show()
            Dim button = Find(Of Button)(form, "Button2")
            place = New Drawing.Point(button.Left + button.Width \ 2, button.Top + button.Height \ 2)
        End Using
        WaitFor(Function() Windows("Fix Wnd").Length = 1)
        Run("xdotool", "mousemove --window " & window & " " & place.X & " " & place.Y & " click 1")
    End Sub

    Sub PutOnServer(ByVal name As String, ByVal contents As String)
        File.WriteAllText(Path.Combine(ServerFolder, name), contents)
    End Sub

    ' A copy of the program's build in a folder of its own, to run and to update.
    Function CopyOfBuild() As String
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        copies.Add(folder)
        For Each file In Directory.GetFiles(Build, "*.dll").Concat({Path.Combine(Build, "FixWindow.exe")})
            IO.File.Copy(file, Path.Combine(folder, Path.GetFileName(file)))
        Next
        Return folder
    End Function

    ' After a test: its programs and other windows end, and the windows of its forms are gone.
    Sub CleanUp()
        For Each folder In copies
            Run("pkill", "-f " & folder)
            Directory.Delete(folder, True)
        Next
        copies.Clear()
        Run("pkill", "-x xdg-open")
        Run("pkill", "-x xmessage")
        WaitFor(Function() Not Windows("Fix Wnd").Any())
    End Sub
End Module
