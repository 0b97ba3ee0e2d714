' Stand-in for EnterpriseDT's FTP client (edtFTPnet): the members that the update check calls, handing
' the FTP work on to FluentFTP.
Imports FluentFTP

Namespace EnterpriseDT.Net.Ftp

    Public Enum FTPConnectMode
        PASV
    End Enum

    Public Enum FTPTransferType
        BINARY
    End Enum

    Public Class FTPClient

        Private client As FluentFTP.FtpClient

        Public Property RemoteHost As String
        Public Property ConnectMode As FTPConnectMode
        Public Property TransferType As FTPTransferType

        ''' <summary>Sets up the client for RemoteHost; the connection opens at Login.</summary>
        Public Sub Connect()
            client = New FluentFTP.FtpClient(RemoteHost)
            client.Config.DataConnectionType = FtpDataConnectionType.PASV
        End Sub

        Public Sub Login(ByVal user As String, ByVal password As String)
            client.Credentials = New System.Net.NetworkCredential(user, password)
            client.Connect()
        End Sub

        Public Sub ChDir(ByVal folder As String)
            client.SetWorkingDirectory(folder)
        End Sub

        ''' <summary>The names in the working folder.</summary>
        Public Function Dir() As String()
            Dim names As New List(Of String)
            For Each name As String In client.GetNameListing()
                names.Add(name.Substring(name.LastIndexOf("/") + 1))
            Next
            Return names.ToArray()
        End Function

        Public Function Exists(ByVal remoteFile As String) As Boolean
            Return client.FileExists(remoteFile)
        End Function

        Public Sub Quit()
            If client IsNot Nothing Then client.Disconnect()
        End Sub

    End Class

End Namespace
