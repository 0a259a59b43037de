''' <summary>
''' Lets the user pick another window and change how it is shown. Button1 starts FindWindowTimer,
''' which polls the window under the cursor until a Shift plus left-click stores its handle in
''' iCurrentHandle. The check boxes and the slider then pass that handle to SetWindowTopMost,
''' SetWindowTransparent and SetWindowGhost. WindowCheckTimer keeps testing the handle and, once it
''' no longer names a window, disables the options group and clears every option. An update check
''' runs at load, and Button2 starts an update on request.
''' </summary>
Public Class Form1

    Private Declare Function GetAsyncKeyState Lib "user32.dll" (ByVal vKey As Int32) As Short
    Private Declare Function IsWindow Lib "user32.dll" (ByVal hwnd As Int32) As Int32

    ''' <summary>
    ''' Holds the handle that every option handler acts on; it keeps this starting value until a
    ''' window is picked.
    ''' </summary>
    Private iCurrentHandle = -7913

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        SliderTrans.Enabled = CheckBox2.Checked
        If CheckBox2.Checked Then
            SetWindowTransparent(iCurrentHandle, True, SliderTrans.Value)
        Else
            ' Turning transparency off passes 0 as the level.
            SetWindowTransparent(iCurrentHandle, False, 0)
        End If
    End Sub

    Private Sub SliderTrans_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SliderTrans.Scroll
        SetWindowTransparent(iCurrentHandle, True, SliderTrans.Value)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Button1.Text = "Shift-click window title"
        Button1.Enabled = False
        FindWindowTimer.Enabled = True
    End Sub

    Private Sub FindWindowTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindWindowTimer.Tick
        Label1.Text = "Targeted: " & TitleOfWindowUnderMouse()
        Label1.Tag = TitleOfWindowUnderMouse()

        ' Virtual key 1 is the left mouse button and 16 is Shift; both must read as pressed on the
        ' same tick.
        If GetAsyncKeyState(1) <> 0 And GetAsyncKeyState(16) <> 0 Then
            iCurrentHandle = HwndOfWindowUnderMouse()
            Button1.Text = "Target a window"
            Button1.Enabled = True
            FindWindowTimer.Enabled = False
            GroupBox2.Enabled = True
        End If
    End Sub

    Private Sub WindowCheckTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WindowCheckTimer.Tick
        If IsWindow(iCurrentHandle) = 0 Then
            Label2.ImageIndex = 1
            Label2.Text = "      Window is not found."
            GroupBox2.Enabled = False
            ' Clearing the boxes runs their CheckedChanged handlers, so each effect is switched
            ' off against the stored handle and the slider is disabled.
            CheckBox1.Checked = False
            CheckBox2.Checked = False
            CheckBox3.Checked = False
        Else
            Label2.ImageIndex = 0
            Label2.Text = "      Window is found!"
            GroupBox2.Enabled = True
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        SetWindowTopMost(iCurrentHandle, CheckBox1.Checked)
    End Sub

    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        SetWindowGhost(iCurrentHandle, CheckBox3.Checked)
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Button2.Parent = Me
        Button2.BringToFront()
        ' Button2 now belongs to the form, so Top is form-relative; for example, Top 10 with
        ' GroupBox1 at Top 8 and Height 100 gives 122.
        Button2.Top = Button2.Top + GroupBox1.Height + GroupBox1.Top + 4
        Call AutoUpdateStartupCheck("http://autoupdate.vendor.example/fixwnd.html")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If MsgBox("Start autoupdate?", MsgBoxStyle.OkCancel, "") = MsgBoxResult.Ok Then
            Try
                AutoUpdate("http://autoupdate.vendor.example/fixwnd.dat")
            Catch ex As Exception
                MsgBox("Update failed.", MsgBoxStyle.Information, "AutoUpdate")
            End Try
        End If
    End Sub
End Class
