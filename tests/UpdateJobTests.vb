' Jobs 7 and 8: the update, from the update server stand-in (stubs/server) that http_proxy leads to.
Public Class UpdateJobTests
    Implements IDisposable
    ''' <summary>
    ''' Base address written into each checkfile below; the last test also expects the opened
    ''' changelog's window to carry this address plus the changelog's name as its title.
    ''' </summary>
    Private Const Server As String = "http://autoupdate.vendor.example/"

    <Theory>
    <InlineData("1.0.0", "No new version is available.")>
    <InlineData(Nothing, "An error occured during the update, please check your internet connection.")>
    <InlineData("1.1", "Update failed.")>
    Public Sub UpdateAnswersWhatTheCheckfileAndDownloadGive(ByVal version As String, ByVal answer As String)
        ' Removing the checkfile first means the Nothing case finds none at all, which the program
        ' answers with its connection error; File.Delete does not throw when the file is already
        ' absent.
        File.Delete(Path.Combine(ServerFolder, "fixwnd.dat"))
        ' A checkfile holds the version on its first line and the download address on its second;
        ' 1.1 points at missing.exe, which the server does not hold, so the download is what
        ' fails.
        If version IsNot Nothing Then PutOnServer("fixwnd.dat", version & vbLf & Server & "missing.exe" & vbLf)
        Using form As New Fix_Window.Form1
            form.Show()
            ' Both boxes are answered with Return, and exactly two texts are expected in order:
            ' the confirmation, then the outcome.
            Assert.Equal({"Start autoupdate?", answer}, AnswerMessages(Sub() Find(Of Button)(form, "Button2").PerformClick()))
        End Using
        Assert.False(File.Exists(Application.ExecutablePath & "_new.exe"))
    End Sub

    <Fact>
    Public Sub NewerVersionIsStartedAndThisOneEnds()
        ' The served build is the same file with bytes appended, so it is longer, and the length
        ' check at the end shows that it replaced the copy.
        Dim exe = Path.Combine(CopyOfBuild(), "FixWindow.exe"), served = Path.Combine(ServerFolder, "FixWindow.exe")
        File.Copy(exe, served, True)
        File.AppendAllText(served, "newer build")
        PutOnServer("fixwnd.dat", "9.9.9" & vbLf & Server & "FixWindow.exe" & vbLf)
        Using app = Process.Start("mono", exe)
            ClickUpdateButton()
            AnswerMessage("", "Return")
            AnswerMessage("AutoUpdate", "Return")
            ' The old process must end within ten seconds; the changelog question then comes from
            ' the build that replaced it.
            Assert.True(app.WaitForExit(10000))
            WindowId("View changelog\?")
            Assert.Equal(New FileInfo(served).Length, New FileInfo(exe).Length)
        End Using
    End Sub

    <Fact>
    Public Sub NewBuildTakesTheOldNameAndOpensTheChangelog()
        Dim exe = Path.Combine(CopyOfBuild(), "FixWindow.exe")
        ' This recreates what an update leaves behind: the new build beside the old name, and junk
        ' under the old name.
        File.Move(exe, exe & "_new.exe")
        File.WriteAllText(exe, "old build")
        PutOnServer("fixwnd.html", "<p>What is new</p>")
        Using app = Process.Start("mono", exe & "_new.exe")
            WindowId("View changelog\?")
            Assert.False(File.Exists(exe & "_new.exe"))
            Assert.NotEqual("old build", File.ReadAllText(exe))
            AnswerMessage("View changelog\?", "Return")
            ' Return answers yes, so the page opens in a window titled with its address.
            Assert.NotEqual("", WindowId(Server & "fixwnd.html"))
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CleanUp()
    End Sub
End Class
