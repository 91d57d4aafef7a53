Imports System.Net.Sockets

''' <summary>The cloud's stand-in: Debian's pyftpdlib on the INI's host, with a folder of its own.</summary>
Public Class FtpServer
    Implements IDisposable
    ''' <summary>
    ''' Folder sits beside the runner's folder and is the server's root, so a file uploaded into
    ''' DDMENU through the server appears on disk under Folder &amp; "/DDMENU".
    ''' </summary>
    Public ReadOnly Folder As String = Path.GetFullPath(App.Path & "/../FTP")
    Private ReadOnly mServer As Process

    Sub New()
        ' Deleting and recreating the folder gives each fixture instance an empty root; Delete
        ' with True removes subfolders as well.
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        Directory.CreateDirectory(Folder)
        ' exec makes python replace the bash shell, so Kill in Dispose ends the server process
        ' itself and not only a shell around it; -w allows uploads, and stderr is discarded.
        mServer = Process.Start("bash", "-c ""exec /usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 2121 -w -d " & Folder & " -u FTP_USER -P FTP_PASSWORD 2>/dev/null""")
        ' Polls up to 100 times, 100 ms apart (about ten seconds), until a TCP connect to port
        ' 2121 succeeds; if none does, the constructor still returns without error.
        For i As Integer = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", 2121)
                    ' A successful connect shows the server is listening; leaving the loop through
                    ' Using still disposes the client.
                    Exit For
                End Using
            Catch ex As SocketException
                ' Only socket failures are caught and retried; any other exception leaves the
                ' constructor.
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        ' xUnit calls this once, after every test in the class that takes this fixture has run.
        mServer.Kill()
    End Sub
End Class

' The cloud upload and download begin behind the licence check: these run the steps after it.
Public Class CloudTests
    Implements IClassFixture(Of FtpServer)
    ''' <summary>
    ''' One server is shared by all tests in this class, so the constructor clears its subfolders
    ''' instead of restarting it.
    ''' </summary>
    Private ReadOnly mFtp As FtpServer

    Sub New(ByVal ftp As FtpServer)
        mFtp = ftp
        ' Each test gets a fresh database, and folders left under the server root are removed so
        ' an earlier upload cannot make the upload test's first ChDir succeed.
        NewDat()
        For Each vsDir As String In Directory.GetDirectories(ftp.Folder)
            Directory.Delete(vsDir, True)
        Next
    End Sub

    ''' <summary>
    ''' The user and the default password match the -u and -P the server was started with; the host
    ''' comes from gsAP7Host.
    ''' </summary>
    Shared Function Login(Optional ByVal vsPwd As String = "FTP_PASSWORD") As FitsFTP
        Return New FitsFTP(gsAP7Host, "FTP_USER", vsPwd, "", "")
    End Function

    ' cmdDDMenuUpload: the DDMenu file made in the work folder and put into the up folder, made when missing.
    <Fact>
    Sub UploadPutsTheDDMenuFile()
        RunApp(Sub(f)
                   Seed()
                   Dim vsFile As String = gWorkDir & "\DDMenu_" & gStoreID & ".TXT"
                   Assert.True(f.DailyMenuBackup(gStoreID, vsFile))
                   Dim ap As FitsFTP = Login()
                   Assert.True(ap.Open())
                   ' The up folder is missing at first, so ChDir must report False; MKDir then
                   ' creates it.
                   Assert.False(ap.ChDir(gsAP7UpDir))
                   Assert.True(ap.MKDir(gsAP7UpDir))
                   Assert.True(ap.ChDir(gsAP7UpDir))
                   Assert.True(ap.PutFile(vsFile, GetFileName(vsFile), vMsg))
                   ap.Close()
                   ' The server-side path is fixed, so this check holds only while gsAP7UpDir
                   ' names DDMENU and gStoreID is A01.
                   Assert.Equal(File.ReadAllText(vsFile), File.ReadAllText(mFtp.Folder & "/DDMENU/DDMenu_A01.TXT"))
               End Sub)
    End Sub

    ' cmdDDMenuDownload: the file fetched from the up folder into the work folder and loaded into
    ' emptied tables.
    <Fact>
    Sub DownloadLoadsTheDDMenuFile()
        RunApp(Sub(f)
                   Seed()
                   Directory.CreateDirectory(mFtp.Folder & "/DDMENU")
                   ' The export is written straight into the server's root, so there is a file to
                   ' fetch without an upload.
                   f.DailyMenuBackup(gStoreID, mFtp.Folder & "/DDMENU/DDMenu_A01.TXT")
                   ' Both tables are emptied so that the later value and count checks can pass
                   ' only through the load.
                   goFC.Execute("DELETE FROM MENUITEM", 0)
                   goFC.Execute("DELETE FROM TBLAREA", 0)
                   Dim ap As FitsFTP = Login()
                   Assert.True(ap.Open())
                   Assert.True(ap.ChDir(gsAP7UpDir))
                   Assert.True(ap.GetFile(gWorkDir, "DDMenu_" & gStoreID & ".TXT", Nothing, ""))
                   ap.Close()
                   Assert.True(LoadDDMenu(gWorkDir & "\DDMenu_A01.TXT", False))
                   Assert.Equal("牛肉麵", Value("SELECT ItemName AS v FROM MENUITEM"))
                   Assert.Equal(1, Count("TBLAREA"))
                   ' A section naming a column that does not exist must make LoadDDMenu return
                   ' False.
                   File.WriteAllLines(Work & "/SS1.TXT", {"[TBLAREA]", "NoSuchColumn", """1"""})
                   Assert.False(LoadDDMenu(Work & "/SS1.TXT", False))
                   Assert.False(Login().ChDir("NOSUCH"))
                   Assert.False(Login().GetFile(gWorkDir, "NOSUCH.TXT", Nothing, ""))
               End Sub)
    End Sub

    <Fact>
    Sub WrongPasswordFailsToOpen()
        ' Any password other than the one given to the server must make Open fail.
        RunApp(Sub(f) Assert.False(Login("wrong").Open()))
    End Sub

    ' Without the licence key both buttons refuse and send nothing.
    <Fact>
    Sub WithoutKeyBothButtonsRefuse()
        RunApp(Sub(f)
                   Seed()
                   f.tabPage.SelectedIndex = 1
                   For Each cmd As Button In {f.cmdDDMenuUpload, f.cmdDDMenuDownload}
                       ' Answer is started before each click so that its timer answers the message
                       ' the click opens; exactly one message must appear.
                       Dim seen As List(Of String) = Answer(True)
                       cmd.PerformClick()
                       Assert.Equal("未設定授權碼, 無法作業", seen.Single())
                   Next
               End Sub)
        ' These checks run after RunApp has closed the window: nothing reached the server root and
        ' no DDMenu file was made in Work.
        Assert.Empty(Directory.GetFileSystemEntries(mFtp.Folder))
        Assert.Empty(Directory.GetFiles(Work, "DDMenu*"))
    End Sub
End Class
