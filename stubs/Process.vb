' Stand-in for Process.Start(url) as AutoUpdateModule calls it, compiled in off Windows only: Mono 6.8 throws
' "Cannot find the specified file" for every address, so the address is handed to xdg-open.
Friend Class Process

    Public Shared Function Start(ByVal fileName As String) As Global.System.Diagnostics.Process
        Return Global.System.Diagnostics.Process.Start("xdg-open", fileName)
    End Function
End Class
