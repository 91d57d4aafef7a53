Imports System.IO
Imports System.Text

''' <summary>
''' The program's start, its globals and the small helpers that the form calls.
''' </summary>
Public Module modAP104

    Public gvConvUTF8 As String
    Public gUserID As String
    Public gCalendar As String
    Public gsServerID As String
    Public gIDMENUTitle As String
    Public gLOGFile As String
    Public gERRFile As String
    Public goFC As FitsConn
    Public gOPDate As String
    Public gStoreID As String
    Public gsAP7CID As String = ""
    Public gsAP7Host As String
    Public gsAP7UpDir As String
    Public gWorkDir As String

    Public vMsg As String
    Public vSQL As String
    Public vRecAffected As Integer

    ''' <summary>
    ''' Reads ..\DAT\AP7.INI beside the program folder, opens the database it names and runs the
    ''' window. The paths in the INI are taken from the program folder's parent.
    ''' </summary>
    Public Sub Main()
        If App.PrevInstance Then Exit Sub

        Dim voIni As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each vsLine As String In File.ReadAllLines(App.Path & "\..\DAT\AP7.INI")
            Dim i As Integer = InStr(vsLine, "=")
            If i > 0 Then voIni(Trim(Left(vsLine, i - 1))) = Trim(Mid(vsLine, i + 1))
        Next
        gStoreID = voIni("StoreID")
        gUserID = voIni("UserID")
        gvConvUTF8 = voIni("ConvUTF8")
        gCalendar = voIni("Calendar")
        gsServerID = voIni("ServerID")
        gIDMENUTitle = voIni("IDMENUTitle")
        gsAP7Host = voIni("AP7Host")
        gsAP7UpDir = voIni("AP7UpDir")
        gWorkDir = App.Path & "\..\" & voIni("WorkDir")
        If Not DirExists(gWorkDir) Then MkDir(gWorkDir)
        gLOGFile = gWorkDir & "\" & App.EXEName & ".LOG"
        gERRFile = gWorkDir & "\" & App.EXEName & ".ERR"

        goFC = New FitsConn(App.Path & "\..\" & voIni("DBFile"))
        goFC.SQL = "SELECT ParamValue FROM xxPARAM WHERE ParamID = 'OPDATE'"
        Dim rs As FitsRS = goFC.Execute("", 0)
        gOPDate = If(rs.EOF, "", rs("ParamValue").ToString())

        Application.Run(New fmAP104)
    End Sub

    ''' <summary>The caption in the running language: this build runs in the text's own.</summary>
    Public Function _T(ByVal pvText As String, ByVal pvAlt As String) As String
        Return pvText
    End Function

    ''' <summary>Sets the window caption; callers pass False and the flag changes nothing.</summary>
    Public Sub initCaption(ByVal frm As Form, ByVal pvFlag As Boolean)
        frm.Text = App.Title
    End Sub

    ''' <summary>Shrinks the form to the screen's working area where it is larger, and centres it.</summary>
    Public Sub SetDispPM(ByVal frm As Form)
        Dim voArea As Rectangle = Screen.FromControl(frm).WorkingArea
        frm.Size = New Size(Math.Min(frm.Width, voArea.Width), Math.Min(frm.Height, voArea.Height))
        frm.Location = New Point(voArea.Left + (voArea.Width - frm.Width) \ 2, voArea.Top + (voArea.Height - frm.Height) \ 2)
    End Sub

    Public Sub DoEvents()
        Application.DoEvents()
    End Sub

    Public Sub Pause(ByVal pvSeconds As Double)
        Dim vdEnd As Date = Now.AddSeconds(pvSeconds)
        Do While Now < vdEnd
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Public Sub WriteLog(ByVal pvMsg As String)
        On Error Resume Next
        File.AppendAllText(gLOGFile, Format(Now, "yyyy-MM-dd HH:mm:ss") & " " & pvMsg & vbCrLf)
    End Sub

    ''' <summary>Writes Err's number and text with the procedure's name to the error file.</summary>
    Public Sub ErrorProc(ByVal pvProc As String)
        Dim vsLine As String = Format(Now, "yyyy-MM-dd HH:mm:ss") & " " & pvProc & " Err " & Err.Number & ": " & Err.Description & vbCrLf
        On Error Resume Next
        File.AppendAllText(gERRFile, vsLine)
    End Sub

    ''' <summary>
    ''' Columns of the grid from "&lt;a|^b|&gt;c": one column a part, its caption after the mark
    ''' that aligns it (&lt; left, ^ centre, &gt; right).
    ''' </summary>
    Public Sub FGSetHeader(ByVal fg As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, ByVal pvHeader As String)
        Dim vsCols() As String = Split(pvHeader, "|")
        fg.Cols = vsCols.Length
        For i As Integer = 0 To vsCols.Length - 1
            Dim vsCap As String = vsCols(i)
            Dim viAlign As Integer = If(vsCap = "", 0, InStr("<^>", Left(vsCap, 1)))
            If viAlign > 0 Then
                fg.ColAlignment(i) = {HorizontalAlignment.Left, HorizontalAlignment.Center, HorizontalAlignment.Right}(viAlign - 1)
                vsCap = Mid(vsCap, 2)
            End If
            fg(0, i) = vsCap
        Next
    End Sub

    Public Function FileExists(ByVal pvFile As String) As Boolean
        Return File.Exists(pvFile)
    End Function

    Public Function DirExists(ByVal pvDir As String) As Boolean
        Return Directory.Exists(pvDir)
    End Function

    ''' <summary>The path ending with the separator; an empty path stays empty.</summary>
    Public Function AddBackslash(ByVal pvPath As String, ByVal pvSep As String) As String
        If pvPath = "" OrElse pvPath.EndsWith(pvSep) Then Return pvPath
        Return pvPath & pvSep
    End Function

    ''' <summary>The part after the last \ or /.</summary>
    Public Function GetFileName(ByVal pvPath As String) As String
        Return pvPath.Substring(pvPath.LastIndexOfAny({"\"c, "/"c}) + 1)
    End Function

    ''' <summary>A value as written between double quotes, with "" inside read as one ".</summary>
    Public Function UnQuot(ByVal pvText As String) As String
        If Len(pvText) >= 2 AndAlso pvText.StartsWith("""") AndAlso pvText.EndsWith("""") Then
            Return Mid(pvText, 2, Len(pvText) - 2).Replace("""""", """")
        End If
        Return pvText
    End Function

    ''' <summary>A SQL string literal; the flag changes nothing.</summary>
    Public Function QuotStr(ByVal pvText As String, ByVal pvFlag As Boolean) As String
        Return "'" & Replace(pvText, "'", "''") & "'"
    End Function

    Public Sub DisplblMsg(ByVal lbl As Label, ByVal pvMsg As String, ByVal pvOption As Integer)
        lbl.Text = pvMsg
    End Sub

    Public Sub OpenTxtFile(ByVal pvFile As String)
        StartDoc(pvFile, 1)
    End Sub

    ''' <summary>
    ''' Opens the file with the desktop's opener. Mono's shell execute tries to run the file itself,
    ''' so on Unix the opener is called by name, with the path's separators made the system's.
    ''' </summary>
    Public Sub StartDoc(ByVal pvFile As String, ByVal pvWindowStyle As Integer)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Process.Start("xdg-open", """" & pvFile.Replace("\"c, "/"c) & """")
        Else
            Process.Start(New ProcessStartInfo(pvFile) With {.UseShellExecute = True})
        End If
    End Sub

    ''' <summary>
    ''' Loads a DDMenu or SS file: each section, headed by a line [TABLE], empties that table and
    ''' loads the rows under it. True when every section loaded. Both callers pass False.
    ''' </summary>
    Public Function LoadDDMenu(ByVal pvFile As String, ByVal pvFlag As Boolean) As Boolean
        On Error GoTo Err_Handler
        LoadDDMenu = False
        Dim voEncoding As Encoding = If(gvConvUTF8 = "Y", Encoding.UTF8, Encoding.Default)
        Dim vsLines() As String = File.ReadAllLines(pvFile, voEncoding)
        Dim vbOK As Boolean = True
        Dim i As Integer = 0
        Do While i < vsLines.Length
            Dim vsLine As String = Trim(vsLines(i))
            i = i + 1
            If vsLine.StartsWith("[") And vsLine.EndsWith("]") Then
                Dim vsTable As String = Mid(vsLine, 2, Len(vsLine) - 2)
                Dim j As Integer = i
                Do While j < vsLines.Length AndAlso Not vsLines(j).StartsWith("[")
                    j = j + 1
                Loop
                Dim n As Integer
                goFC.Execute("DELETE FROM " & vsTable, vRecAffected)
                If Not goFC.LoadLines(vsLines.Skip(i).Take(j - i).ToArray(), vsTable, n) Then vbOK = False
                WriteLog(vsTable & _T("載入", "") & ":" & n)
                i = j
            End If
        Loop
        LoadDDMenu = vbOK
        Exit Function
Err_Handler:
        ErrorProc("LoadDDMenu")
    End Function

End Module
