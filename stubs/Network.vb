' Stand-in for My.Computer.Network.DownloadFile as AutoUpdateModule calls it, compiled in off Windows only:
' Mono's runtime throws NullReferenceException building the progress dialog that showUI asks for, so the
' call is passed on to the runtime's own member without that dialog.
Namespace My

    Partial Friend Class MyComputer
        Private ReadOnly networkWithoutDialog As New NetworkWithoutDialog

        Public Shadows ReadOnly Property Network() As NetworkWithoutDialog
            Get
                Return networkWithoutDialog
            End Get
        End Property
    End Class

    Friend Class NetworkWithoutDialog
        Inherits Global.Microsoft.VisualBasic.Devices.Network

        Public Shadows Sub DownloadFile(ByVal address As String, ByVal destinationFileName As String, ByVal userName As String, ByVal password As String, ByVal showUI As Boolean, ByVal connectionTimeout As Integer, ByVal overwrite As Boolean)
            MyBase.DownloadFile(address, destinationFileName, userName, password, False, connectionTimeout, overwrite)
        End Sub
    End Class
End Namespace
