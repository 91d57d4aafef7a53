Imports System.IO
Imports System.Net

''' <summary>
''' The cloud backup folder on an FTP host, over the framework's FTP client. The host may carry a
''' port (127.0.0.1:2121). ChDir, GetFile and PutFile work in the folder last changed to.
''' </summary>
Public Class FitsFTP
    Private mHost As String
    Private mCred As NetworkCredential
    Private mDir As String = ""

    Public Sub New(ByVal pvHost As String, ByVal pvUser As String, ByVal pvPwd As String, ByVal pvOption1 As String, ByVal pvOption2 As String)
        mHost = pvHost
        mCred = New NetworkCredential(pvUser, pvPwd)
    End Sub

    Private Function Request(ByVal pvPath As String, ByVal pvMethod As String) As FtpWebRequest
        Dim req As FtpWebRequest = CType(WebRequest.Create("ftp://" & mHost & "/" & pvPath), FtpWebRequest)
        req.Method = pvMethod
        req.Credentials = mCred
        req.KeepAlive = False
        Return req
    End Function

    ' Runs the request and reads its answer; False when the host refuses it.
    Private Function Run(ByVal req As FtpWebRequest) As Boolean
        Try
            Using resp As WebResponse = req.GetResponse()
                resp.GetResponseStream().CopyTo(Stream.Null)
            End Using
            Return True
        Catch ex As WebException
            WriteLog("FTP " & req.Method & " " & req.RequestUri.ToString() & ": " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>Logs in; False when the host refuses the user.</summary>
    Public Function Open() As Boolean
        Return Run(Request("", WebRequestMethods.Ftp.PrintWorkingDirectory))
    End Function

    ''' <summary>False when the folder is not there.</summary>
    Public Function ChDir(ByVal pvDir As String) As Boolean
        If Not Run(Request(pvDir & "/", WebRequestMethods.Ftp.ListDirectory)) Then Return False
        mDir = pvDir & "/"
        Return True
    End Function

    Public Function MKDir(ByVal pvDir As String) As Boolean
        Return Run(Request(pvDir, WebRequestMethods.Ftp.MakeDirectory))
    End Function

    ''' <summary>Saves the remote file as pvLocalDir\pvRemoteName.</summary>
    Public Function GetFile(ByVal pvLocalDir As String, ByVal pvRemoteName As String, ByVal pvOption1 As Object, ByVal pvOption2 As String) As Boolean
        Dim req As FtpWebRequest = Request(mDir & pvRemoteName, WebRequestMethods.Ftp.DownloadFile)
        Try
            Using resp As WebResponse = req.GetResponse(), fs As New FileStream(pvLocalDir & "\" & pvRemoteName, FileMode.Create)
                resp.GetResponseStream().CopyTo(fs)
            End Using
            Return True
        Catch ex As WebException
            WriteLog("FTP GetFile " & pvRemoteName & ": " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>Puts the local file under pvRemoteName; pvMsg gets the reason when it fails.</summary>
    Public Function PutFile(ByVal pvLocalFile As String, ByVal pvRemoteName As String, ByRef pvMsg As String) As Boolean
        Dim req As FtpWebRequest = Request(mDir & pvRemoteName, WebRequestMethods.Ftp.UploadFile)
        Try
            Using fs As New FileStream(pvLocalFile, FileMode.Open, FileAccess.Read), rq As Stream = req.GetRequestStream()
                fs.CopyTo(rq)
            End Using
            req.GetResponse().Close()
            Return True
        Catch ex As Exception
            pvMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>Each request has its own connection, so nothing stays open.</summary>
    Public Sub Close()
        mDir = ""
    End Sub
End Class
