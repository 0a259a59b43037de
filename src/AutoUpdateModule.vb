Imports System.Net
Imports System.IO
Imports System.Windows.Forms


''' <summary>
''' Self-update in two runs: AutoUpdate downloads the new executable next to the running one, starts
''' it and ends this process. On its first start, that copy runs AutoUpdateStartupCheck, which
''' deletes the old executable and renames itself into its place. The three fields are written by
''' AutoUpdate and are read only inside this module.
''' </summary>
Module AutoUpdateModule
    Private Declare Sub Sleep Lib "kernel32.dll" (ByVal dwMilliseconds As Integer)

    Private sURL_Checkfile As String
    Private sURL_Download As String
    Private sLatestVersion As String

    Sub AutoUpdateStartupCheck(sChangelogURL As String)
        Dim sAppLowerCaseFullName As String
        Dim sOriginalAppFullName As String

        sAppLowerCaseFullName = Application.ExecutablePath.ToLower
        ' Strips the last 8 characters, the length of "_new.exe", so C:\App\tool.exe_new.exe
        ' yields C:\App\tool.exe; the value is only used when the suffix check below passes.
        sOriginalAppFullName = Application.ExecutablePath.Substring(0, Application.ExecutablePath.Length - 8)

        ' Comparing the lower-cased path makes the suffix test case-insensitive; a normal start
        ' under the original name skips this whole block.
        If sAppLowerCaseFullName.EndsWith("_new.exe") Then
            'sleep for a while to make sure that the original application had closed
            Sleep(1000)

            ' The rename below needs the original name free, so the old executable is deleted
            ' first; Kill raises an error if the file is still in use, which the preceding
            ' one-second wait is there to avoid.
            If My.Computer.FileSystem.FileExists(sOriginalAppFullName) Then
                Kill(sOriginalAppFullName)
                Sleep(1000)
            End If

            'rename this application
            My.Computer.FileSystem.RenameFile(Application.ExecutablePath, My.Computer.FileSystem.GetName(sOriginalAppFullName))

            'offer to open the changelog
            If MsgBox("Application has been updated, view changelog?", MsgBoxStyle.YesNoCancel, "View changelog?") = MsgBoxResult.Yes Then
                ' Only Yes opens the changelog; No and Cancel both just continue.
                Process.Start(sChangelogURL)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Expects the checkfile to hold the version on its first line and the download URL on its
    ''' second, separated by LF.
    ''' </summary>
    Sub AutoUpdate(ByVal sCheckfileURL As String)
        'sCheckfileURL is the full path to the checkfile

        Dim sCheckFileContents As String

        'retrieve the version number stored in the checkfile on the web
        'and the download url
        sURL_Checkfile = sCheckfileURL
        Dim strTemp() As String
        sCheckFileContents = GetURL(sURL_Checkfile)
        ' GetURL returns Nothing on any request failure, and blank content is handled the same
        ' way, so both end the update with the connection message.
        If sCheckFileContents = Nothing OrElse sCheckFileContents.Trim.Length = 0 Then
            MsgBox("An error occured during the update, please check your internet connection.", MsgBoxStyle.Information, "AutoUpdate")
            Exit Sub
        End If

        strTemp = Split(sCheckFileContents, vbLf)
        sLatestVersion = strTemp(0)
        sURL_Download = strTemp(1)

        'if new version is not available
        If VersionAisBiggerThanB(sLatestVersion, Application.ProductVersion) = False Then
            MsgBox("No new version is available.", MsgBoxStyle.Information, "AutoUpdate")
            Exit Sub
        End If

        'download new version .exe as original.exe_new.exe, with the same path as the original app.
        Dim sTempAppFullName As String
        ' Appends "_new.exe" to the full current path, the suffix that AutoUpdateStartupCheck
        ' looks for; tool.exe becomes tool.exe_new.exe in the same folder.
        sTempAppFullName = Application.ExecutablePath & "_new.exe"
        Try
            ' No credentials, a progress dialog shown, a 100 ms connection timeout, and
            ' overwriting any leftover copy; cancelling the dialog raises an error that lands in
            ' the Catch below.
            My.Computer.Network.DownloadFile(sURL_Download, sTempAppFullName, "", "", True, 100, True)
        Catch 'error occured in download
            MsgBox("Update failed.", MsgBoxStyle.Information, "AutoUpdate")
            ' Removes a partially downloaded file so a later start is not renamed into place from
            ' it; errors while deleting are ignored.
            Try
                If My.Computer.FileSystem.FileExists(sTempAppFullName) Then
                    Kill(sTempAppFullName)
                End If
            Catch
            End Try
            Exit Sub
        End Try
        MsgBox("The application will now restart.", MsgBoxStyle.Information, "AutoUpdate")
        ' The new copy is started first, and End then terminates this process at once, which frees
        ' the old executable for the new copy to delete.
        Shell(sTempAppFullName, AppWinStyle.NormalFocus)

        'Close this version
        End
    End Sub

    Private Function VersionAisBiggerThanB(sVA As String, sVB As String)
        Try
            Dim vVA, vVB As Version
            vVA = New Version(String.Join(".", (sVA & ".0.0.0").Split("."c), 0, 4))
            vVB = New Version(String.Join(".", (sVB & ".0.0.0").Split("."c), 0, 4))
            If vVA > vVB Then
                Return True
            Else
                Return False
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reads the whole response body as one string; any exception while creating the request,
    ''' sending it or reading the body yields Nothing instead.
    ''' </summary>
    Private Function GetURL(ByVal sURL As String) As String
        Try
            Dim mRequest As WebRequest = WebRequest.Create(sURL)
            Dim mResponse As WebResponse = mRequest.GetResponse()
            Using mResponseStream As StreamReader = New StreamReader(mResponse.GetResponseStream())
                Return mResponseStream.ReadToEnd
            End Using
        Catch
            Return Nothing
        End Try
    End Function
End Module
