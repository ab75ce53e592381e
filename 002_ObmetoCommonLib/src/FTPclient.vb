Namespace FTP
    ''' <summary>An FTP client; the updater only creates one.</summary>
    Public Class FTPclient
    End Class
End Namespace
