' Jobs 1-6: Fix Wnd starts, targets another program's window and changes it; the effects are read from the X server.
Public Class WindowJobTests
    Implements IDisposable

    <Fact>
    Public Sub StartShowsTheFixWndWindow()
        ' A copy of the build runs under mono as a separate process, the way a user starts it.
        Using app = Process.Start("mono", Path.Combine(CopyOfBuild(), "FixWindow.exe"))
            Assert.NotEqual("", WindowId("Fix Wnd"))
            ' The pause catches a start that shows the window and then crashes.
            Threading.Thread.Sleep(1500)
            Assert.False(app.HasExited)
        End Using
    End Sub

    <Fact>
    Public Sub ShiftClickTargetsTheWindowUnderThePointer()
        ' The target window covers 500–800 by 400–500, so the point 600,420 used below lands
        ' inside it.
        Using target = StartTarget("ShiftClicked"), form As New Fix_Window.Form1
            form.Show()
            Dim button = Find(Of Button)(form, "Button1"), modify = Find(Of GroupBox)(form, "GroupBox2")
            ' Before anything is targeted, the status reads not found and the group of changes
            ' stays disabled.
            Assert.True(WaitFor(Function() Find(Of Label)(form, "Label2").Text.Trim() = "Window is not found."))
            Assert.False(modify.Enabled)

            button.PerformClick()
            Assert.Equal("Shift-click window title", button.Text)
            ' Shift and the mouse button stay down until the form re-enables its button, which
            ' shows that it has taken the window under the pointer; they are released only after
            ' that.
            Run("xdotool", "mousemove 600 420 keydown shift mousedown 1")
            Assert.True(WaitFor(Function() button.Enabled))
            Run("xdotool", "mouseup 1 keyup shift")

            Assert.Equal("Targeted: ShiftClicked", Find(Of Label)(form, "Label1").Text)
            Assert.Equal("Target a window", button.Text)
            Assert.True(modify.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub StatusFollowsTheTargetAndResetsWhenItCloses()
        Using target = StartTarget("Followed"), form = TargetedForm()
            Dim status = Find(Of Label)(form, "Label2")
            Dim boxes = {Find(Of CheckBox)(form, "CheckBox1"), Find(Of CheckBox)(form, "CheckBox2"), Find(Of CheckBox)(form, "CheckBox3")}
            Assert.True(WaitFor(Function() status.Text.Trim() = "Window is found!"))
            ' Image 0 marks a found window; image 1 marks one that is missing.
            Assert.Equal(0, status.ImageIndex)
            For Each box In boxes
                box.Checked = True
            Next

            ' Once the target dies, the form has to notice on its own, clear every checkbox and
            ' disable the group.
            target.Kill()
            Assert.True(WaitFor(Function() status.Text.Trim() = "Window is not found."))
            Assert.Equal(1, status.ImageIndex)
            Assert.False(Find(Of GroupBox)(form, "GroupBox2").Enabled)
            Assert.All(boxes, Sub(box) Assert.False(box.Checked))
        End Using
    End Sub

    <Fact>
    Public Sub TopMostKeepsTheTargetAbove()
        Using target = StartTarget("Above"), form = TargetedForm()
            Dim topMost = Find(Of CheckBox)(form, "CheckBox1")
            topMost.Checked = True
            Assert.Contains("_NET_WM_STATE_ABOVE", Run("xprop", "-id " & WindowId("Above") & " _NET_WM_STATE"))
            topMost.Checked = False
            Assert.DoesNotContain("_NET_WM_STATE_ABOVE", Run("xprop", "-id " & WindowId("Above") & " _NET_WM_STATE"))
        End Using
    End Sub

    <Fact>
    Public Sub TransparencyFollowsTheSlider()
        Using target = StartTarget("Faded"), form = TargetedForm()
            Dim opacity = Function() Run("xprop", "-id " & WindowId("Faded") & " _NET_WM_WINDOW_OPACITY").Split("="c).Last().Trim()
            Dim slider = Find(Of TrackBar)(form, "SliderTrans")
            Find(Of CheckBox)(form, "CheckBox2").Checked = True
            ' The opacity property repeats an 8-bit value in all four bytes: 220 × &H1010101 =
            ' 3705461980, so checking the box applies the slider's starting value of 220.
            Assert.Equal(CStr(220L * &H1010101L), opacity())

            ' A click 12 pixels inside the slider's left end moves its value down.
            Dim leftEnd = slider.PointToScreen(New Drawing.Point(12, slider.Height \ 2))
            Run("xdotool", "mousemove " & leftEnd.X & " " & leftEnd.Y & " click 1")
            Assert.True(WaitFor(Function() slider.Value < 220))
            Assert.True(WaitFor(Function() opacity() = CStr(slider.Value * &H1010101L)))

            Find(Of CheckBox)(form, "CheckBox2").Checked = False
            ' &HFFFFFFFF (4294967295) means fully opaque once transparency is turned off.
            Assert.Equal(CStr(&HFFFFFFFFL), opacity())
        End Using
    End Sub

    <Fact>
    Public Sub GhostLetsClicksThrough()
        Using target = StartTarget("Ghost"), form = TargetedForm()
            Dim ghost = Find(Of CheckBox)(form, "CheckBox3"), reached = WindowAt(600, 420)
            ghost.Checked = True
            ' With ghost on, a click at the same point reaches some other window, so the click
            ' passes through the target.
            Assert.NotEqual(reached, WindowAt(600, 420))
            ghost.Checked = False
            Assert.Equal(reached, WindowAt(600, 420))
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CleanUp()
    End Sub
End Class
