' Stand-in for EnterpriseDT.Net.Ftp (edtFTPnet): a small FTP client over .NET's FtpWebRequest.
' Remote paths are taken relative to the login folder.
Imports System.IO
Imports System.Net

Namespace EnterpriseDT.Net.Ftp
    Public Class FTPFile
        ''' <summary>The file name only (no folder).</summary>
        Public Property Name As String
    End Class

    Public Class FTPConnection
        ''' <summary>Host name or IP, optionally "host:port" or "ftp://host[:port]".</summary>
        Public Property ServerAddress As String
        Public Property UserName As String
        Public Property Password As String

        Private _connected As Boolean

        ''' <summary>Checks the server and login (PWD); throws on failure.</summary>
        Public Sub Connect()
            _connected = False
            Using resp = Send("", WebRequestMethods.Ftp.PrintWorkingDirectory)
            End Using
            _connected = True
        End Sub

        Public Sub Close()
            _connected = False
        End Sub

        Public Sub UploadFile(localPath As String, remoteFile As String)
            CheckConnected()
            Dim req = NewRequest(remoteFile, WebRequestMethods.Ftp.UploadFile)
            Dim data = File.ReadAllBytes(FixLocal(localPath))
            req.ContentLength = data.Length
            Using s = req.GetRequestStream()
                s.Write(data, 0, data.Length)
            End Using
            Using resp = req.GetResponse()
            End Using
        End Sub

        ''' <summary>Downloads remoteFile to localPath. The local file is written only after the
        ''' whole download succeeded.</summary>
        Public Sub DownloadFile(localPath As String, remoteFile As String)
            CheckConnected()
            Using resp = Send(remoteFile, WebRequestMethods.Ftp.DownloadFile), ms As New MemoryStream()
                resp.GetResponseStream().CopyTo(ms)
                File.WriteAllBytes(FixLocal(localPath), ms.ToArray())
            End Using
        End Sub

        ''' <summary>Deletes remoteFile; throws if the server refuses (like edtFTPnet), else True.</summary>
        Public Function DeleteFile(remoteFile As String) As Boolean
            CheckConnected()
            Using resp = Send(remoteFile, WebRequestMethods.Ftp.DeleteFile)
            End Using
            Return True
        End Function

        ''' <summary>The entries of a remote folder (names via NLST); throws if the folder cannot be listed.</summary>
        Public Function GetFileInfos(dir As String) As FTPFile()
            CheckConnected()
            Dim files As New List(Of FTPFile)
            Using resp = Send(dir, WebRequestMethods.Ftp.ListDirectory),
                  rd As New StreamReader(resp.GetResponseStream())
                Dim line = rd.ReadLine()
                While line IsNot Nothing
                    Dim name = line.Trim().TrimEnd("/"c)
                    name = name.Substring(name.LastIndexOf("/"c) + 1)
                    If name <> "" AndAlso name <> "." AndAlso name <> ".." Then files.Add(New FTPFile With {.Name = name})
                    line = rd.ReadLine()
                End While
            End Using
            Return files.ToArray()
        End Function

        Private Sub CheckConnected()
            If Not _connected Then Throw New InvalidOperationException("The FTP connection is not connected (call Connect first).")
        End Sub

        Private Function Send(remotePath As String, method As String) As FtpWebResponse
            Return CType(NewRequest(remotePath, method).GetResponse(), FtpWebResponse)
        End Function

        Private Function NewRequest(remotePath As String, method As String) As FtpWebRequest
            Dim host = If(ServerAddress, "").Trim()
            If host = "" Then Throw New InvalidOperationException("No FTP server address was set.")
            If host.StartsWith("ftp://", StringComparison.OrdinalIgnoreCase) Then host = host.Substring(6)
            host = host.TrimEnd("/"c)
            ' Relative to the login folder: "\" and repeated or leading "/" are dropped.
            Dim parts = If(remotePath, "").Replace("\"c, "/"c).Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim path = String.Join("/", parts.Select(Function(p) Uri.EscapeDataString(p)))
            If method = WebRequestMethods.Ftp.ListDirectory AndAlso path <> "" Then path &= "/"
            Dim req = CType(WebRequest.Create("ftp://" & host & "/" & path), FtpWebRequest)
            req.Method = method
            req.Credentials = New NetworkCredential(If(UserName, ""), If(Password, ""))
            req.UseBinary = True
            req.UsePassive = True
            req.KeepAlive = False
            req.Proxy = Nothing
            Return req
        End Function

        Private Shared Function FixLocal(p As String) As String
            If IO.Path.DirectorySeparatorChar = "/"c Then Return p.Replace("\"c, "/"c)
            Return p
        End Function
    End Class
End Namespace
