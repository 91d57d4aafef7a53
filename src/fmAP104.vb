' Moves store setup tables between the database and comma-separated text files, either one
' TABLE.TXT per table in a chosen folder or one combined DDMenu_<store>.TXT that can also be sent
' to or fetched from an FTP host. initForm fills fgList with a fixed list of table names in column
' 0, and CheckFiles, the export handlers and the import handlers each write a status into columns
' 1 and 2 of the matching row. Imports read with mInputEncoding and exports write with
' mOutputEncoding, both chosen from gvConvUTF8 when the form loads. Import paths delete a table's
' rows before loading it, and most of them then set the SF_MenuChangeFlag parameter to Y. Every
' routine uses On Error GoTo Err_Handler, where ErrorProc reports the routine name and Resume Next
' carries on at the statement after the one that failed.
Imports System.Text

Public Class fmAP104

    ''' <summary>
    ''' Version text that initForm shows in lblMsg and writes to the log at startup.
    ''' </summary>
    Private msVER_ID As String = "U.211227"

    ''' <summary>
    ''' Encoding used to read every import file, through goFC.LoadText and LoadxxParam; set in
    ''' initForm and later switched by chkLocalEncoding.
    ''' </summary>
    Private mInputEncoding As Encoding
    ''' <summary>
    ''' Encoding passed to every WriteToFile export; only initForm sets it, so the checkbox never
    ''' changes how files are written.
    ''' </summary>
    Private mOutputEncoding As Encoding

    ''' <summary>
    ''' Runs once from fmAP104_Load. The sizer is disabled and a wait cursor shown until setup ends,
    ''' and because errors resume at the next statement, one failing step still lets the remaining
    ''' steps run.
    ''' </summary>
    Private Sub initForm()
        On Error GoTo Err_Handler
        C1SizerLight1.Enabled = False
        Cursor = Cursors.WaitCursor
        DoEvents()

        ' A gvConvUTF8 value of exactly "Y" selects UTF-8 for both reading and writing; any other
        ' value, including empty, selects the system default encoding for both.
        If gvConvUTF8 = "Y" Then
            mInputEncoding = Encoding.UTF8
            mOutputEncoding = Encoding.UTF8
        Else
            mInputEncoding = Encoding.Default
            mOutputEncoding = Encoding.Default
        End If

        ' The tooltip starts as App.UpdateDate; clicking lblProgID replaces it with the creation
        ' time of the running program file.
        Dim TT As New ToolTip()
        TT.SetToolTip(lblProgID, App.UpdateDate)
        Text = ""
        Call initCaption(Me, False)
        ' lblMode gets the user ID here; Timer1_Tick would overwrite it with the clock, but the
        ' timer is left off below.
        lblDate.Text = Format(DateTime.Now, gCalendar)
        lblMode.Text = gUserID
        lblMsg.Text = msVER_ID
        WriteLog(App.EXEName & ": " & msVER_ID)

        '新增欄位，修改欄位及寬度

        Timer1.Interval = 1000
        ' With Timer1 disabled, Timer1_Tick never runs, so lblMode keeps showing the user ID.
        Timer1.Enabled = False

        ' Three columns: 0 holds the table name that every handler turns into NAME.TXT, 1 holds a
        ' status, 2 holds a file name, a count or an error text.
        Call FGSetHeader(fgList, _T("<資料檔名|^狀態|>作業說明", ""))
        With fgList
            ' Rows = 1 keeps only the header, so the fourteen AddItem calls fill rows 1 to 14 and
            ' every loop that runs from 1 To Rows - 1 visits exactly these names. Some handlers
            ' match the names exactly as spelled here (xxPARAM, xxCODE) and others only after
            ' UCase, so changing the case of an entry changes which branch it takes.
            .Rows = 1
            .ColWidth(0) = 133
            .ColWidth(1) = 10 * 8
            Call .AddItem("TBLAREA")
            Call .AddItem("TBLINFO")
            Call .AddItem("MENUTYPE")
            Call .AddItem("MENUITEM")
            Call .AddItem("MENUNOTE")
            Call .AddItem("KPORT")
            Call .AddItem("MATLIST")
            Call .AddItem("MATUSAGE")
            Call .AddItem("RPTTIMESET")
            Call .AddItem("xxCODETYPE")
            Call .AddItem("xxCODE")
            Call .AddItem("SHIFT")
            Call .AddItem("xxPARAM")
            Call .AddItem("APINI")
            ' Makes row 1 current, so cmdLoadFile has a table to work on before the user clicks
            ' anything.
            .Row = 1
        End With

        With fgList
            ' List-box selection lets the user pick several separate rows; cmdGenStoreMenu exports
            ' only the rows for which IsSelected is true.
            .SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionListBox
            ' Minimum row height of 25 * 1.1 = 27.5.
            .RowHeightMin = 25 * 1.1
        End With

        ' Restores the folder that cmdSelectFile saved under AP7/AP104/txtDir; on a first run it
        ' is empty and the handlers ask for a folder.
        txtDir.Text = GetSetting("AP7", "AP104", "txtDir", "")

        ' Must come after both the grid rows and txtDir are set, since it reads the table names
        ' and the folder together.
        CheckFiles()
        pag1.Text = _T("轉檔作業", "")
        pag2.Text = _T("雲備份", "")
        If gsServerID = "" Or gIDMENUTitle = "AP" Then
            '不期待UPLOAD及DOWNLOAD
        End If
        tabPage.SelectedIndex = 0
        Cursor = Cursors.Default
        DoEvents()
        C1SizerLight1.Enabled = True
        SetDispPM(Me)
Exit_Handler:
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("initForm")
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens the log file named by gLOGFile when it exists; otherwise the missing path is shown in
    ''' lblMsg.
    ''' </summary>
    Private Sub lblDate_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDate.DoubleClick
        On Error GoTo Err_Handler
        Dim vsFilename As String = ""
        If FileExists(gLOGFile) Then
            Call OpenTxtFile(gLOGFile)
            Exit Sub
        End If
        vsFilename = _T("沒找到檔案:", "") & gLOGFile
        Call DisplblMsg(lblMsg, vsFilename, 0)
Exit_Handler:
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("lblDate_DoubleClick")
        Resume Next
    End Sub

    ''' <summary>
    ''' Same as the date label, but for the error file named by gERRFile.
    ''' </summary>
    Private Sub lblMode_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMode.DoubleClick
        On Error GoTo Err_Handler
        Dim vsFilename As String = ""
        If FileExists(gERRFile) Then
            Call OpenTxtFile(gERRFile)
            Exit Sub
        End If
        vsFilename = _T("沒找到檔案:", "") & gERRFile
        Call DisplblMsg(lblMsg, vsFilename, 0)
Exit_Handler:
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("lblMode_DoubleClick")
        Resume Next
    End Sub

    ''' <summary>
    ''' Marks each row "V" with NAME.TXT in column 2 when the file exists in the chosen folder, or
    ''' "-" with an empty column 2 when it does not. The path is the folder text followed directly
    ''' by the table name and .TXT; for example a folder of D:\DATA\ and row xxCODE checks
    ''' D:\DATA\xxCODE.TXT.
    ''' </summary>
    Private Sub CheckFiles()
        '檢查檔案, 設定checkbox
        On Error GoTo Err_Handler

        Dim i As Integer
        Dim vsDir As String = AddBackslash(txtDir.Text, "\")
        Dim vsFilename As String
        Dim vsTmp As String
        Dim vsTable As String

        With fgList
            For i = 1 To .Rows - 1
                vsTable = .Item(i, 0)
                vsFilename = vsDir & vsTable & ".TXT"
                ' vsTmp acts as a flag: empty means the file was found, "X" means it was not.
                vsTmp = ""
                If Not FileExists(vsFilename) Then
                    vsTmp = "X"
                End If

                If vsTmp = "" Then
                    .Item(i, 1) = "V"
                    .Item(i, 2) = vsTable & ".TXT"
                Else
                    .Item(i, 1) = "-"
                    .Item(i, 2) = ""
                End If
            Next i
        End With

Exit_Handler:
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("fmAP104_CheckFiles")
        Resume Next
    End Sub

    ''' <summary>
    ''' End stops the whole application at once, not just this form, so no form closing events run.
    ''' </summary>
    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        End
    End Sub

    Private Sub fmAP104_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        initForm()
    End Sub

    ''' <summary>
    ''' Shows the clock as HH:mm:ss in lblMode, but only while Timer1 is enabled, which initForm
    ''' leaves off.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        lblMode.Text = Format(Now, "HH:mm:ss")
    End Sub

    Private Sub cmdViewLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error GoTo Err_Handler

        Dim lsDir As String

        lsDir = Application.StartupPath
Exit_Handler:
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("cmdViewLog_Click")
        Resume Next
    End Sub

    ''' <summary>
    ''' Looks up the running assembly's file by name inside Application.StartupPath and puts its
    ''' creation time into a new tooltip on lblProgID.
    ''' </summary>
    Private Sub lblProgID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblProgID.Click
        On Error GoTo Err_Handler
        Dim vsPgmDateTime As Object
        Dim lsDir As String
        Dim lsPgmName As String
        Dim lsPgmFullPathName As String
        Dim fiFileInfo As System.IO.FileInfo

        lsDir = Application.StartupPath
        ' Only the file name of the assembly path is kept and then joined back onto StartupPath.
        lsPgmFullPathName = System.Reflection.Assembly.GetExecutingAssembly().Location
        lsPgmName = System.IO.Path.GetFileName(lsPgmFullPathName)
        fiFileInfo = My.Computer.FileSystem.GetFileInfo(lsDir & "\" & lsPgmName)
        vsPgmDateTime = fiFileInfo.CreationTime
        Dim TT As New ToolTip()
        TT.SetToolTip(lblProgID, vsPgmDateTime)

        '正式區已不check檔案日期
Exit_Handler:
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("lblProgID_Click")
        Resume Next
    End Sub

    ''' <summary>
    ''' Bulk import of every listed file except the five skipped tables: each present file empties
    ''' its table and reloads it through goFC.LoadText. Exit_Handler runs on every exit, including
    ''' the early ones for a missing folder or a declined prompt, so the MenuItem CtrlFlag update
    ''' always runs.
    ''' </summary>
    Private Sub cmdLoadMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoadMenu.Click
        On Error GoTo Err_Handler

        lblMsg.Text = ""
        '進行轉檔
        Dim rs As FitsRS
        Dim vsDir As String = AddBackslash(txtDir.Text, "\")
        Dim vsFilename As String
        Dim vsTmp As String
        Dim i As Integer, vsTable As String
        Dim n As Integer '載入筆數

        ' Stops before any database work when no folder has been chosen.
        If vsDir = "" Then
            lblMsg.Text = _T("請先選擇目錄", "")
            GoTo Exit_Handler
        End If

        ' Rows <= 1 means only the header row exists, so there is no table to load.
        If fgList.Rows <= 1 Then
            lblMsg.Text = _T("目錄下沒有載入資料檔", "")
            GoTo Exit_Handler
        End If

        ' Any ORDERH row whose OPDate is NULL makes the user confirm first, since the prompt warns
        ' that replacing these tables under such orders may leave them mismatched.
        goFC.SQL = "SELECT OrderPID FROM ORDERH WHERE OPDate is NULL "
        rs = goFC.Execute("", 0)
        If Not rs.EOF Then
            vMsg = _T("還有未結帳資料! ", "") + vbCrLf
            vMsg = vMsg + _T("進行本作業可能會使交易資料對應錯誤", "") + vbCrLf
            vMsg = vMsg + _T("確定要執行嗎??", "")
            ' Declining jumps straight to Exit_Handler, so no table is cleared.
            If Not frmSure.Sure(vMsg, lblTitle.Text, "", "") Then GoTo Exit_Handler
        End If

        '清除資料
        vsTmp = ""
        n = 0
        For i = 1 To fgList.Rows - 1
            vsTable = fgList(i, 0)
            vsFilename = vsDir & vsTable & ".TXT"
            vsTmp = ""
            If Not FileExists(vsFilename) Then
                vsTmp = _T("檔案不存在", "")
            Else
                ' UCase makes the match ignore case, so the list entry xxPARAM is caught here as
                ' XXPARAM.
                Select Case UCase(vsTable)
                    ' These five get the skip text as their status; the check below turns that
                    ' into the not-processed status instead of the error status.
                    Case "APINI", "XXPARAM", "TBLAREA", "TBLINFO", "KPORT" '不自動載入及手動輸入
                        vsTmp = _T("不載入本檔案", "")
                    Case Else
                        ' The old rows are deleted before LoadText runs, so a failed load does not
                        ' bring them back.
                        vSQL = "DELETE FROM " & vsTable
                        goFC.Execute(vSQL, vRecAffected)
                        lblMsg.Text = vsTable & _T("資料清除筆數:", "") & vRecAffected
                        DoEvents()
                        ' A False result from goFC.LoadText marks the row as failed; the table has
                        ' already been emptied by then.
                        If Not goFC.LoadText(vsFilename, vsTable, n, vRecAffected, mInputEncoding) Then
                            vsTmp = _T("轉置失敗", "")
                        End If
                End Select
            End If

            ' Empty vsTmp shows the load-OK status with n; the skip text shows not-processed; any
            ' other text shows the error status with the text itself. The comparison works because
            ' _T is called with the same arguments in both places.
            If vsTmp = "" Then
                fgList(i, 1) = _T("載入", "") & "OK"
                fgList(i, 2) = n
                vMsg = vsTable & _T("載入", "")
                lblMsg.Text = vMsg
            Else
                If vsTmp = _T("不載入本檔案", "") Then
                    fgList(i, 1) = _T("不處理", "")
                Else
                    fgList(i, 1) = _T("異常", "")
                End If
                fgList(i, 2) = vsTmp
            End If
            DoEvents()

        Next i
        ' Set once after the loop, whether or not individual rows failed.
        goFC.SetParamValue("SF_MenuChangeFlag", "Y")

Exit_Handler:
        On Error Resume Next
        ' Turns every NULL CtrlFlag in MenuItem into an empty string, the same step cmdLoadFile
        ' runs after loading MENUITEM on its own.
        goFC.SQL = "Update MenuItem Set CtrlFlag = '' Where CtrlFlag is NULL "
        goFC.Execute("", 0)
        Exit Sub
Err_Handler:
        ErrorProc("fmAP104_cmdLoadMenu_Click")
        Resume Next
    End Sub

    ''' <summary>
    ''' Lets the user pick the folder that all per-table imports and exports use.
    ''' </summary>
    Private Sub cmdSelectFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSelectFile.Click
        lblMsg.Text = ""
        Call FolderBrowserDialog1.ShowDialog()
        Dim vsSelPath As String = FolderBrowserDialog1.SelectedPath
        ' The dialog result is not read; only an empty SelectedPath ends the handler here.
        If vsSelPath = "" Then Exit Sub

        txtDir.Text = vsSelPath
        ' Saved under the same key that initForm reads, so the folder is remembered for the next
        ' start.
        SaveSetting("AP7", "AP104", "txtDir", vsSelPath)

        ' Refreshes the V/- marks for the newly chosen folder.
        CheckFiles()

        Exit Sub
Err_Handler:
        ErrorProc("cmdSelectFile_Click")
        Resume Next
    End Sub

    ''' <summary>
    ''' Imports only the file for the current grid row. The button is hidden while it runs and
    ''' Exit_Handler shows it again on every path, including the early exits.
    ''' </summary>
    Private Sub cmdLoadFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLoadFile.Click
        On Error GoTo Err_Handler
        lblMsg.Text = ""
        cmdLoadFile.Visible = False
        DoEvents()
        '進行轉檔
        Dim vsDir As String = AddBackslash(txtDir.Text, "\")
        Dim vsFilename As String
        Dim vsTable As String
        Dim n As Integer '載入筆數

        If vsDir = "" Then
            lblMsg.Text = _T("請先選擇目錄", "")
            GoTo Exit_Handler
        End If

        If fgList.Rows <= 1 Then
            lblMsg.Text = _T("目錄下沒有載入資料檔", "")
            GoTo Exit_Handler
        End If

        ' Row is below 1 when nothing or only the header is current.
        Dim vRow As Integer = fgList.Row
        If vRow < 1 Then
            lblMsg.Text = _T("請先選擇載入資料檔", "")
            GoTo Exit_Handler
        End If
        vsTable = fgList(vRow, 0)
        vsFilename = vsDir & vsTable & ".TXT"
        If Not FileExists(vsFilename) Then
            lblMsg.Text = _T("找不到要載入的資料檔", "")
            GoTo Exit_Handler
        End If

        ' APINI is not a table: its file is copied over App.Path\..\DAT\AP7.INI and the database
        ' is not touched. This test is case-sensitive.
        If vsTable = "APINI" Then
            FileCopy(vsFilename, App.Path & "\..\DAT\AP7.INI")
            fgList(vRow, 1) = "OK"
            lblMsg.Text = _T("本店基本資料載入OK", "")
            GoTo Exit_Handler
        End If

        '清除資料
        vMsg = _T("轉入檔案:", "") & vsTable & vbCrLf
        vMsg = vMsg & _T("是否要清除現有資料?", "")
        ' Answering no keeps the existing rows, and the file is loaded on top of them.
        If frmSure.Sure(vMsg, lblTitle.Text, "", "") Then
            vSQL = "DELETE FROM " & vsTable
            goFC.Execute(vSQL, vRecAffected)
            vMsg = vsTable & " Records Deleted: " & vRecAffected
            lblMsg.Text = vMsg
        End If

        '轉入資料
        n = 0
        ' xxPARAM goes through LoadxxParam, which saves each line by ParamID instead of using
        ' goFC.LoadText.
        If UCase(vsTable) = "XXPARAM" Then
            If LoadxxParam(vsFilename, vsTable, n) Then
                fgList(vRow, 1) = "OK"
                fgList(vRow, 2) = n
                lblMsg.Text = vsTable & ".TXT" & _T("資料載入", "") & "OK"
            Else
                fgList(vRow, 1) = _T("寫入失敗", "")
            End If
            ' The menu-change flag is set for xxPARAM whether or not LoadxxParam reported success.
            goFC.SetParamValue("SF_MenuChangeFlag", "Y")
        Else
            If Not goFC.LoadText(vsFilename, vsTable, n, vRecAffected, mInputEncoding) Then
                fgList(vRow, 1) = _T("寫入失敗", "")
            Else
                fgList(vRow, 1) = "OK"
                fgList(vRow, 2) = n
                lblMsg.Text = vsTable & ".TXT" & _T("資料載入", "") & "OK"
            End If
            ' For MENUTYPE, TBLINFO and TBLAREA the menu-change flag is set after the load
            ' whatever its result; MENUITEM instead gets its NULL CtrlFlag values replaced by an
            ' empty string.
            Select Case UCase(vsTable)
                Case "MENUTYPE", "TBLINFO", "TBLAREA", "XXPARAM"
                    goFC.SetParamValue("SF_MenuChangeFlag", "Y")
                Case "MENUITEM"
                    goFC.SQL = "Update MenuItem Set CtrlFlag = '' Where CtrlFlag is NULL "
                    goFC.Execute("", 0)
            End Select
        End If
Exit_Handler:
        On Error Resume Next
        cmdLoadFile.Visible = True
        DoEvents()
        Exit Sub
Err_Handler:
        ErrorProc("fmAP104_cmdLoadFile_Click")
        Resume Next
    End Sub


    ''' <summary>
    ''' Loads xxPARAM line by line so each parameter is saved by ParamID through the xxPARAM
    ''' object's Save. piRecCount ends as the number of data lines read, header excluded.
    ''' </summary>
    Private Function LoadxxParam(ByVal pvFileName As String, ByVal pvTable As String, ByRef piRecCount As Integer) As Boolean
        '載入XXPARAM臨時檔XXParam.TXT到表XXParam
        On Error GoTo Err_Handler
        LoadxxParam = False

        ' The reader uses mInputEncoding, so the chkLocalEncoding setting applies here as it does
        ' to goFC.LoadText.
        Dim oReadStream As System.IO.StreamReader = New System.IO.StreamReader(pvFileName, mInputEncoding)

        Dim readText As String
        ' The first line is read and discarded as the header. A file of a header and three data
        ' lines gives piRecCount = 3; a header-only or empty file gives 0.
        readText = oReadStream.ReadLine
        piRecCount = 0
        Do Until oReadStream.EndOfStream
            readText = oReadStream.ReadLine
            piRecCount = piRecCount + 1
            Dim vsTxn() As String
            ' Split does not honour quotes, so each line must carry its four values with no comma
            ' inside any of them; UnQuot is then applied to each piece.
            vsTxn = Split(readText, ",")
            Dim rskp As New xxPARAM
            Dim rs As FitsRS
            With rskp
                .ParamID = UnQuot(vsTxn(0))
                .ParamName = UnQuot(vsTxn(1))
                .ParamValue = UnQuot(vsTxn(2))
                .Remark = UnQuot(vsTxn(3))
                ' The OPDATE parameter always takes the current gOPDate instead of the file's
                ' value, so loading a file never moves the operating date.
                If UCase(.ParamID) = "OPDATE" Then
                    .ParamValue = gOPDate
                End If

                ' RNo stays 0 when no row has this ParamID and takes the stored value when one
                ' does; Save receives whichever it is. After the full delete that cmdLoadFile or
                ' cmdEXEC can run first, every RNo found here is 0.
                goFC.SQL = "select rno From xxparam Where paramid = " & QuotStr(.ParamID, False)
                rs = goFC.Execute("", 0)
                .RNo = 0
                If Not rs.EOF Then
                    .RNo = Val(rs("rno"))
                End If

                Call .Save(goFC)
            End With

            DoEvents()
        Loop

        LoadxxParam = True
Exit_Handler:
        On Error Resume Next
        ' Closing in Exit_Handler closes the reader after a normal finish too; On Error Resume
        ' Next keeps a close failure from looping back into Err_Handler.
        oReadStream.Close()
        Exit Function
Err_Handler:
        ErrorProc("fmBK0104_LoadxxParam")
        Resume Next
    End Function

    ''' <summary>
    ''' Exports the shared tables to one NAME.TXT each in the chosen folder; APINI, TBLAREA,
    ''' TBLINFO, xxPARAM and KPORT get the not-processed status instead. Each file is written with
    ''' an empty section name and a comma separator.
    ''' </summary>
    Private Sub cmdSaveMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveMenu.Click
        On Error GoTo Err_Handler
        lblMsg.Text = ""
        '進行轉出
        Dim vsDir As String = AddBackslash(txtDir.Text, "\")
        Dim vsFilename As String
        Dim vsTmp As String

        If vsDir = "" Then
            lblMsg.Text = _T("請先選擇目錄", "")
            Exit Sub
        End If

        ' Unlike the import handlers, exports also stop when the folder does not exist.
        If Not DirExists(vsDir) Then
            lblMsg.Text = _T("目錄不存在:", "") & vsDir
            Exit Sub
        End If

        Dim i As Integer
        Dim vsTable As String
        Dim rs As FitsRS

        For i = 1 To fgList.Rows - 1
            vsTable = fgList(i, 0)
            vsFilename = vsDir & vsTable & ".TXT"
            vsTmp = ""

            ' Case-sensitive match, so the names must be spelled exactly as in the grid list, for
            ' example xxPARAM and xxCODE.
            Select Case vsTable
                Case "APINI", "TBLAREA", "TBLINFO", "xxPARAM", "KPORT"
                    vsTmp = _T("非共用資料", "")
                    GoTo next_i
                Case "MENUTYPE"
                    vSQL = "SELECT TypeNo, TypeName, Price1Cap, " & _
                            " Price2Cap , Price3Cap, Discount, Remark" & _
                            " FROM MENUTYPE ORDER BY TypeNo"
                Case "MENUITEM"
                    vSQL = "SELECT TypeNo, ItemNo, ItemName, ItemCode, " & _
                        " ItemType, Price1, Price2, Price3," & _
                        " KPtype , OpenCode, ImgFile, Remark, CtrlFlag, AvailTime " & _
                        " FROM MENUITEM  ORDER BY TypeNo, ItemNo "
                Case "MENUNOTE"
                    vSQL = "SELECT TypeNo, ListNo, ItemNote, Remark" & _
                            " FROM MENUNOTE ORDER BY TypeNo, ListNo"
                Case "MATLIST"
                    vSQL = "SELECT MatNo, MatType, MatName, " & _
                        " MatUnit, MatPrice, Remark" & _
                        " FROM MATLIST ORDER BY MatNo, MatName"
                Case "MATUSAGE"
                    vSQL = "SELECT MatName, ItemName, UQty1, " & _
                         " UQty2, UQty3, Remark, StkNo, UUnit " & _
                         " FROM MATUSAGE ORDER BY MatName, ItemName"
                Case "SHIFT"
                    vSQL = "SELECT ShiftID, ShiftName, TimeB, TimeE, Remark" & _
                            " FROM SHIFT  ORDER BY ShiftID "
                Case "RPTTIMESET"
                    vSQL = "SELECT ListNo, RptTimeName, TimeB, TimeE, Remark" & _
                            "  From RPTTIMESET"
                    vSQL = vSQL & " ORDER BY ListNo"
                Case "xxCODETYPE"
                    vSQL = "SELECT CodeType, CodeDscp, SysFlag, CodeLen" & _
                            " FROM xxCODETYPE ORDER BY CodeType"
                Case "xxCODE"
                    vSQL = "SELECT CodeType, Code, Dscp, Remark" & _
                            " FROM xxCODE  ORDER BY CodeType, Code"
                Case Else
                    vsTmp = _T("非共用資料", "")
                    GoTo next_i
            End Select
            ' A table with no rows gets the no-data status and no file is written, so any older
            ' file of that name in the folder stays as it was.
            rs = goFC.Execute(vSQL, 0)
            If rs.EOF Then
                vsTmp = vsTable & "-" & _T("沒有資料", "")
            Else
                If Not rs.WriteToFile(vsFilename, mOutputEncoding, "", False, True, ",") Then
                    vsTmp = vsTable & "-" & _T("轉出錯誤", "")
                End If
            End If

' Shared exit for skipped and processed rows, so every row gets a status and its progress message.
next_i:
            If vsTmp = "" Then
                fgList(i, 1) = _T("轉出", "") & "OK"
                fgList(i, 2) = vsTable & ".TXT"
            Else
                If vsTmp = _T("非共用資料", "") Then
                    fgList(i, 1) = _T("不處理", "")
                Else
                    fgList(i, 1) = _T("異常", "")
                End If
                fgList(i, 2) = vsTmp
            End If
            vMsg = vsTable & _T("資料轉出", "")
            lblMsg.Text = vMsg
            Call Pause(1)
        Next i
Exit_Handler:
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("fmAP104_cmdSaveMenu_Click")
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes every table into one file, DDMenu_&lt;gStoreID&gt;.TXT, in the chosen folder by
    ''' calling DailyMenuBackup.
    ''' </summary>
    Private Sub cmdGenDDMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenDDMenu.Click
        '20120418 改成呼叫DailyMenuBackup來轉出DDMenu
        On Error GoTo Err_Handler
        lblMsg.Text = ""
        '進行轉出
        Dim vsDir As String = AddBackslash(txtDir.Text, "\")

        If vsDir = "" Then
            lblMsg.Text = _T("請先選擇目錄", "")
            Exit Sub
        End If

        If Not DirExists(vsDir) Then
            lblMsg.Text = _T("目錄不存在", "") & ":" & vsDir
            Exit Sub
        End If

        Dim vsFilename As String = vsDir & "DDMenu_" & gStoreID & ".TXT"
        ' DailyMenuBackup sends every table to this one path, each under its own section name, so
        ' an existing file is deleted first; a failed delete is ignored and normal error handling
        ' is then restored.
        If FileExists(vsFilename) Then
            On Error Resume Next
            Kill(vsFilename)
            On Error GoTo Err_Handler
        End If

        ' The Boolean result is not checked, and the done message below appears either way.
        DailyMenuBackup(gStoreID, vsFilename)

        lblMsg.Text = _T("轉出DDMenu檔", "") & ":" & vsFilename
Exit_Handler:
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("fmAP104_cmdGenDDMenu_Click")
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes a fixed series of tables, from TBLAREA to xxPARAM, into the single file pvTxnFile,
    ''' each tagged with its table name through WriteToFile's section argument. An empty TBLAREA
    ''' ends the run before anything else is written and leaves the result False; any later empty
    ''' table is just left out. The result is True once the last table has been handled.
    ''' </summary>
    Function DailyMenuBackup(pvStoreID As String, ByVal pvTxnFile As String)
        On Error GoTo Err_Handler
        DailyMenuBackup = False

        Dim rs As FitsRS
        Dim vsFile As String

        vsFile = "TBLAREA"
        vSQL = "SELECT AreaNo, AreaName, Remark"
        vSQL = vSQL & " FROM TBLAREA ORDER BY AreaNo"
        rs = goFC.Execute(vSQL, 0)
        If Not rs.EOF Then
            rs.WriteToFile(pvTxnFile, mOutputEncoding, vsFile, True, True, ",")
        Else
            GoTo Exit_Handler
        End If

        vsFile = "TBLINFO"
        vSQL = "SELECT AreaNo, TblNo, TblName, TblType"
        ' SeqCount is exported as the constant 0, not as a stored value.
        vSQL = vSQL & " , TblSeat, 0 as SeqCount, DispTop, DispLeft"
        vSQL = vSQL & " , DispWidth, DispHeight, Remark"
        vSQL = vSQL & " From TBLINFO  ORDER BY AreaNo, TblNo"
        rs = goFC.Execute(vSQL, 0)
        If Not rs.EOF Then
            rs.WriteToFile(pvTxnFile, mOutputEncoding, vsFile, True, True, ",")
        End If

        vsFile = "MENUTYPE"
        vSQL = "SELECT TypeNo, TypeName, Price1Cap, "
        vSQL = vSQL & " Price2Cap , Price3Cap, Discount, Remark"
        vSQL = vSQL & " FROM MENUTYPE ORDER BY TypeNo"
        rs = goFC.Execute(vSQL, 0)
        If Not rs.EOF Then
            rs.WriteToFile(pvTxnFile, mOutputEncoding, vsFile, True, True, ",")
        End If

        ' Errors are ignored for the MENUITEM step so a failed query can be detected through
        ' Err.Number; clearing it first stops an older error from triggering the retry.
        On Error Resume Next
        Err.Number = 0
        vsFile = "MENUITEM"
        vSQL = "SELECT TypeNo, ItemNo, ItemName, ItemCode, "
        vSQL = vSQL & " ItemType, Price1, Price2, Price3,"
        vSQL = vSQL & " KPtype , OpenCode, ImgFile, Remark "
        vSQL = vSQL & " , CtrlFlag, AvailTime "
        vSQL = vSQL & " FROM MENUITEM  ORDER BY TypeNo, ItemNo "
        rs = goFC.Execute(vSQL, 0)
        ' If the query with CtrlFlag and AvailTime fails, it is run again without those two
        ' columns, so databases that lack them can still export MENUITEM.
        If Err.Number > 0 Then
            vSQL = "SELECT TypeNo, ItemNo, ItemName, ItemCode, "
            vSQL = vSQL & " ItemType, Price1, Price2, Price3,"
            vSQL = vSQL & " KPtype , OpenCode, ImgFile, Remark"
            vSQL = vSQL & " FROM MENUITEM  ORDER BY TypeNo, ItemNo "
            rs = goFC.Execute(vSQL, 0)
        End If
        If Not rs.EOF Then
            rs.WriteToFile(pvTxnFile, mOutputEncoding, vsFile, True, True, ",")
        End If
        ' Normal error handling resumes for the remaining tables.
        On Error GoTo Err_Handler
        vsFile = "MENUNOTE"
        vSQL = "SELECT TypeNo, ListNo, ItemNote, Remark"
        vSQL = vSQL & " FROM MENUNOTE ORDER BY TypeNo, ListNo"
        rs = goFC.Execute(vSQL, 0)
        If Not rs.EOF Then
            rs.WriteToFile(pvTxnFile, mOutputEncoding, vsFile, True, True, ",")
        End If

        vsFile = "MATLIST"
        vSQL = "SELECT MatNo, MatType, MatName, "
        vSQL = vSQL & " MatUnit, MatPrice, Remark"
        vSQL = vSQL & " FROM MATLIST ORDER BY MatNo, MatName"
        rs = goFC.Execute(vSQL, 0)
        If Not rs.EOF Then
            rs.WriteToFile(pvTxnFile, mOutputEncoding, vsFile, True, True, ",")
        End If

        vsFile = "MATUSAGE"
        vSQL = "SELECT MatName, ItemName, UQty1, "
        vSQL = vSQL & " UQty2, UQty3, Remark, StkNo, UUnit "
        vSQL = vSQL & " FROM MATUSAGE ORDER BY MatName, ItemName"
        rs = goFC.Execute(vSQL, 0)
        If Not rs.EOF Then
            rs.WriteToFile(pvTxnFile, mOutputEncoding, vsFile, True, True, ",")
        End If

        vsFile = "KPORT"
        vSQL = "SELECT KPort, KPortType, KPortName, PrintList, PrintItem, Remark"
        vSQL = vSQL & " FROM KPORT  ORDER BY KPort"
        rs = goFC.Execute(vSQL, 0)
        If Not rs.EOF Then
            rs.WriteToFile(pvTxnFile, mOutputEncoding, vsFile, True, True, ",")
        End If

        vsFile = "SHIFT"
        vSQL = "SELECT ShiftID, ShiftName, TimeB, TimeE, Remark"
        vSQL = vSQL & " FROM SHIFT  ORDER BY ShiftID "
        rs = goFC.Execute(vSQL, 0)
        If Not rs.EOF Then
            rs.WriteToFile(pvTxnFile, mOutputEncoding, vsFile, True, True, ",")
        End If

        vsFile = "RPTTIMESET"
        vSQL = "SELECT ListNo, RptTimeName, TimeB, TimeE, Remark"
        vSQL = vSQL & "  From RPTTIMESET"
        vSQL = vSQL & " ORDER BY ListNo"
        rs = goFC.Execute(vSQL, 0)
        If Not rs.EOF Then
            rs.WriteToFile(pvTxnFile, mOutputEncoding, vsFile, True, True, ",")
        End If

        vsFile = "xxCODETYPE"
        vSQL = "SELECT CodeType, CodeDscp, SysFlag, CodeLen"
        vSQL = vSQL & " FROM xxCODETYPE ORDER BY CodeType"
        rs = goFC.Execute(vSQL, 0)
        If Not rs.EOF Then
            rs.WriteToFile(pvTxnFile, mOutputEncoding, vsFile, True, True, ",")
        End If

        vsFile = "xxCODE"
        ' This xxCODE export includes ProgCode, which cmdSaveMenu's xxCODE export leaves out.
        vSQL = "SELECT CodeType, Code, Dscp, Remark, ProgCode "
        vSQL = vSQL & " FROM xxCODE  ORDER BY CodeType, Code"
        rs = goFC.Execute(vSQL, 0)
        If Not rs.EOF Then
            rs.WriteToFile(pvTxnFile, mOutputEncoding, vsFile, True, True, ",")
        End If

        vsFile = "xxPARAM"
        vSQL = "SELECT ParamID, ParamName, ParamValue, Remark"
        ' xxPARAM rows are written in RNo order.
        vSQL = vSQL & " FROM xxPARAM  ORDER BY RNo"
        rs = goFC.Execute(vSQL, 0)
        If Not rs.EOF Then
            rs.WriteToFile(pvTxnFile, mOutputEncoding, vsFile, True, True, ",")
        End If

        DailyMenuBackup = True
Exit_Handler:
        On Error Resume Next
        Exit Function
Err_Handler:
        ErrorProc("fdBK3_DailyMenuBackup")
        Resume Next
    End Function

    ''' <summary>
    ''' Lets the user pick a DDMenu*.txt or SS*.txt file and passes it to LoadDDMenu with False as
    ''' the second argument.
    ''' </summary>
    Private Sub cmdLoadDDMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoadDDMenu.Click
        On Error GoTo Err_Handler
        lblMsg.Text = ""
        OpenFileDialog1.Filter = _T("DDMenu檔案(DDMenu*.txt)|DDMenu*.txt|SS檔案(SS*.txt)|SS*.txt", "")
        Dim vsDialogResult As DialogResult = OpenFileDialog1.ShowDialog()
        ' Only Cancel ends the handler; any other dialog result goes on to the load.
        If vsDialogResult = DialogResult.Cancel Then Exit Sub
        Dim vsFilename As String = OpenFileDialog1.FileName

        If Not LoadDDMenu(vsFilename, False) Then
            vMsg = _T("DDMenu檔轉入失敗", "") & ": " & vsFilename
            frmMsg.ShowMsg(vMsg, "", False)
        Else
            vMsg = _T("DDMenu檔轉入", "") & "OK: " & vsFilename
            frmMsg.ShowMsg(vMsg, "", False)
        End If
        ' The menu-change flag is set whether the load succeeded or failed.
        goFC.SetParamValue("SF_MenuChangeFlag", "Y")
Exit_Handler:
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("fmAP104_cmdLoadDDMenu_Click")
        Resume Next
    End Sub

    ''' <summary>
    ''' Exports every listed row, including the ones cmdSaveMenu skips, to one NAME.TXT each; APINI
    ''' is copied from App.Path\..\DAT\AP7.INI into the folder instead of being queried.
    ''' </summary>
    Private Sub cmdGenStoreFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGenStoreFile.Click
        On Error GoTo Err_Handler
        lblMsg.Text = ""
        '進行轉出
        Dim vsDir As String = AddBackslash(txtDir.Text, "\")

        If vsDir = "" Then
            lblMsg.Text = _T("請先選擇目錄", "")
            Exit Sub
        End If

        If Not DirExists(vsDir) Then
            lblMsg.Text = _T("目錄不存在", "") & ":" & vsDir
            Exit Sub
        End If

        Dim i As Integer
        Dim vsTable As String
        Dim rs As FitsRS
        Dim vsTmp As String
        Dim vsFilename As String
        For i = 1 To fgList.Rows - 1
            vsTable = fgList(i, 0)
            vsFilename = vsDir & vsTable & ".TXT"
            vsTmp = ""
            Select Case vsTable
                Case "APINI"
                    If Not DirExists(App.Path & "\..\DAT\") Then
                        vsTmp = _T("目錄不存在", "")
                    Else
                        FileCopy(App.Path & "\..\DAT\AP7.INI", vsFilename)
                    End If
                Case "TBLAREA"
                    vSQL = "SELECT AreaNo, AreaName, Remark FROM TBLAREA ORDER BY AreaNo"
                Case "TBLINFO"
                    vSQL = "SELECT AreaNo, TblNo, TblName, TblType " & _
                                 ", TblSeat, 0 as SeqCount, DispTop, DispLeft " & _
                                 ", DispWidth, DispHeight, Remark" & _
                                 " From TBLINFO  ORDER BY AreaNo, TblNo"
                Case "MENUTYPE"
                    vSQL = "SELECT TypeNo, TypeName, Price1Cap,  " & _
                                 " Price2Cap , Price3Cap, Discount, Remark FROM MENUTYPE ORDER BY TypeNo"
                Case "MENUITEM"
                    vSQL = "SELECT TypeNo, ItemNo, ItemName, ItemCode, " & _
                                 " ItemType, Price1, Price2, Price3, KPtype , OpenCode, ImgFile, Remark, CtrlFlag, AvailTime " & _
                                " FROM MENUITEM  ORDER BY TypeNo, ItemNo "
                Case "MENUNOTE"
                    vSQL = "SELECT TypeNo, ListNo, ItemNote, Remark FROM MENUNOTE ORDER BY TypeNo, ListNo"
                Case "MATLIST"
                    vSQL = "SELECT MatNo, MatType, MatName,  MatUnit, MatPrice, Remark FROM MATLIST ORDER BY MatNo, MatName"
                Case "MATUSAGE"
                    vSQL = "SELECT MatName, ItemName, UQty1,  UQty2, UQty3, Remark, StkNo, UUnit FROM MATUSAGE ORDER BY MatName, ItemName"
                Case "KPORT"
                    vSQL = "SELECT KPort, KPortType, KPortName, PrintList, PrintItem, Remark FROM KPORT  ORDER BY KPort"
                Case "SHIFT"
                    vSQL = "SELECT ShiftID, ShiftName, TimeB, TimeE, Remark FROM SHIFT  ORDER BY ShiftID "
                Case "RPTTIMESET"
                    vSQL = "SELECT ListNo, RptTimeName, TimeB, TimeE, Remark " & _
                        " From RPTTIMESET ORDER BY ListNo"
                Case "xxCODETYPE"
                    vSQL = "SELECT CodeType, CodeDscp, SysFlag, CodeLen FROM xxCODETYPE ORDER BY CodeType"
                Case "xxCODE"
                    vSQL = "SELECT CodeType, Code, Dscp, Remark, ProgCode  FROM xxCODE  ORDER BY CodeType, Code"
                Case "xxPARAM"
                    vSQL = "SELECT ParamID, ParamName, ParamValue, Remark FROM xxPARAM  ORDER BY RNo"
                Case Else
                    ' Reached only by a name with no case above; all fourteen names that initForm
                    ' lists match a case.
                    vSQL = "SELECT * FROM " & vsTable & " ORDER BY RNo"
            End Select
            ' APINI assigns no query, so vSQL still holds the previous row's text; skipping the
            ' query keeps that text from being run again.
            If vsTable <> "APINI" Then
                rs = goFC.Execute(vSQL, 0)
                If rs.EOF Then
                    vsTmp = vsTable & "-" & _T("沒有資料", "")
                Else
                    If Not rs.WriteToFile(vsFilename, mOutputEncoding, "", False, True, ",") Then
                        vsTmp = vsTable & "-" & _T("轉出錯誤", "")
                    End If
                End If
            End If

            ' Any non-empty vsTmp shows the error status here, since this export has no
            ' not-processed case.
            If vsTmp = "" Then
                fgList(i, 1) = _T("轉出", "") & "OK"
                fgList(i, 2) = vsTable & ".TXT"
            Else
                fgList(i, 1) = _T("異常", "")
                fgList(i, 2) = vsTmp
            End If
            DoEvents()

            lblMsg.Text = vsTable & _T("資料轉出", "")
            ' Short pause between rows, after the progress message is set.
            Call Pause(0.5)
        Next i

        lblMsg.Text = _T("轉出作業完成", "")
Exit_Handler:
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("fmAP104_cmdGenStoreFile_Click")
        Resume Next
    End Sub

    ''' <summary>
    ''' Full restore: every row whose file exists is cleared and reloaded, including xxPARAM through
    ''' LoadxxParam and APINI through a file copy, unlike cmdLoadMenu which skips five names.
    ''' </summary>
    Private Sub cmdEXEC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEXEC.Click
        On Error GoTo Err_Handler
        lblMsg.Text = ""
        '進行轉檔
        Dim rs As FitsRS
        Dim vsDir As String = AddBackslash(txtDir.Text, "\")
        Dim vsFilename As String
        Dim vsTmp As String
        Dim i As Integer, vsTable As String
        Dim rc As Integer

        If vsDir = "" Then
            lblMsg.Text = _T("請先選擇目錄", "")
            Exit Sub
        End If

        If fgList.Rows <= 1 Then
            lblMsg.Text = _T("目錄下沒有載入資料檔", "")
            Exit Sub
        End If

        ' Same open-orders check as cmdLoadMenu: NULL OPDate rows in ORDERH need the user's
        ' confirmation, and declining leaves every table as it was.
        vSQL = "SELECT OrderPID FROM ORDERH WHERE OPDate is NULL "
        rs = goFC.Execute(vSQL, 0)
        If Not rs.EOF Then
            vMsg = _T("還有未結帳資料", "") & "! " + vbCrLf
            vMsg = vMsg + _T("進行本作業可能會使交易資料對應錯誤", "") + vbCrLf
            vMsg = vMsg + _T("確定要執行嗎", "") & "??"
            If Not frmSure.Sure(vMsg, lblTitle.Text, "", "") Then Exit Sub
        End If

        '清除資料後轉入
        For i = 1 To fgList.Rows - 1
            vsTable = fgList(i, 0)
            vsFilename = vsDir & vsTable & ".TXT"
            vsTmp = ""
            ' rc is reset for each row so one row's count does not carry into the next.
            rc = 0

            ' A missing file leaves its table untouched; rows are deleted only for files that
            ' exist.
            If Not FileExists(vsFilename) Then
                vsTmp = _T("檔案不存在", "")
            ElseIf vsTable = "APINI" Then
                If Not DirExists(App.Path & "\..\DAT\") Then
                    vsTmp = _T("目錄不存在", "")
                Else
                    FileCopy(vsFilename, App.Path & "\..\DAT\AP7.INI")
                End If
                ' rc is set to 1 for APINI even when the DAT folder is missing, but it is shown
                ' only when vsTmp stays empty.
                rc = 1
            Else
                ' Deleting before loading means a failed load leaves the table without its old
                ' rows.
                vSQL = "DELETE FROM " & vsTable
                goFC.Execute(vSQL, vRecAffected)
                lblMsg.Text = vsTable & _T("資料清除筆數", "") & ":" & vRecAffected
                DoEvents()

                ' UCase makes the xxPARAM list entry match XXPARAM.
                If UCase(vsTable) = "XXPARAM" Then
                    If Not LoadxxParam(vsFilename, vsTable, rc) Then
                        vsTmp = _T("轉置失敗", "")
                    End If
                Else
                    If Not goFC.LoadText(vsFilename, vsTable, rc, vRecAffected, mInputEncoding) Then
                        vsTmp = _T("轉置失敗", "")
                    End If
                End If
            End If

            If vsTmp = "" Then
                fgList(i, 1) = _T("載入", "") & "OK"
                fgList(i, 2) = rc
            Else
                ' Rows that failed or were skipped show "->" with their reason in column 2.
                fgList(i, 1) = "->"
                fgList(i, 2) = vsTmp
            End If
            lblMsg.Text = vsTable & _T("載入", "")
            DoEvents()
        Next i
        lblMsg.Text = _T("載入作業完成", "")

        ' Set after the loop regardless of how individual rows ended.
        goFC.SetParamValue("SF_MenuChangeFlag", "Y")
Exit_Handler:
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("cmdEXEC_Click")
        Resume Next
    End Sub

    ''' <summary>
    ''' Switches only the import encoding: checked uses the system default, unchecked uses UTF-8.
    ''' Exports keep what initForm chose. This runs only when the box changes state, so until the
    ''' user toggles it mInputEncoding follows gvConvUTF8.
    ''' </summary>
    Private Sub chkLocalEncoding_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLocalEncoding.CheckedChanged
        If chkLocalEncoding.Checked Then
            mInputEncoding = Encoding.Default
        Else
            mInputEncoding = Encoding.UTF8
        End If
    End Sub

    ''' <summary>
    ''' Writes only the selected rows into one fixed file, C:\BK35\StoreMenu.txt, each table under
    ''' its own section name, in the same way DailyMenuBackup builds its combined file.
    ''' </summary>
    Private Sub cmdGenStoreMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenStoreMenu.Click
        On Error GoTo Err_Handler
        Dim vsDir As String = "C:\BK35"
        Dim vsFilename As String = vsDir & "\StoreMenu.txt"
        ' The selected tables are all sent to this single path, so the old file is removed first.
        If FileExists(vsFilename) Then
            Kill(vsFilename)
        End If

        Dim i As Integer
        ' Statuses are cleared first, so after the run a blank row means it was not selected or
        ' has no export case.
        With fgList
            For i = 1 To .Rows - 1
                .Item(i, 1) = ""
                .Item(i, 2) = ""
            Next
        End With

        Dim vsTmp As String

        Dim j As Integer
        Dim vsTable As String
        Dim rs As FitsRS

        For j = 1 To fgList.Rows - 1
            vsTmp = ""
            ' IsSelected follows the list-box selection mode set in initForm, so any mix of rows
            ' can be exported.
            If Not fgList.IsSelected(j) Then GoTo nextj
            vsTable = fgList(j, 0)
            vMsg = _T("選了", "") & ":" & vsTable
            Select Case vsTable
                Case "TBLAREA"
                    vSQL = "SELECT AreaNo, AreaName, Remark"
                    vSQL = vSQL & " FROM TBLAREA ORDER BY AreaNo"
                Case "TBLINFO"
                    vSQL = "SELECT AreaNo, TblNo, TblName, TblType"
                    vSQL = vSQL & " , TblSeat, 0 as SeqCount, DispTop, DispLeft"
                    vSQL = vSQL & " , DispWidth, DispHeight, Remark"
                    vSQL = vSQL & " From TBLINFO  ORDER BY AreaNo, TblNo"
                Case "MENUTYPE"
                    vSQL = "SELECT TypeNo, TypeName, Price1Cap, "
                    vSQL = vSQL & " Price2Cap , Price3Cap, Discount, Remark"
                    vSQL = vSQL & " FROM MENUTYPE ORDER BY TypeNo"
                Case "MENUITEM"
                    vSQL = "SELECT TypeNo, ItemNo, ItemName, ItemCode, "
                    vSQL = vSQL & " ItemType, Price1, Price2, Price3,"
                    vSQL = vSQL & " KPtype , OpenCode, ImgFile, Remark, CtrlFlag, AvailTime "
                    vSQL = vSQL & " FROM MENUITEM  ORDER BY TypeNo, ItemNo "
                Case "MENUNOTE"
                    vSQL = "SELECT TypeNo, ListNo, ItemNote, Remark"
                    vSQL = vSQL & " FROM MENUNOTE ORDER BY TypeNo, ListNo"
                Case "MATLIST"
                    vSQL = "SELECT MatNo, MatType, MatName, "
                    vSQL = vSQL & " MatUnit, MatPrice, Remark"
                    vSQL = vSQL & " FROM MATLIST ORDER BY MatNo, MatName"
                Case "MATUSAGE"
                    vSQL = "SELECT MatName, ItemName, UQty1, "
                    vSQL = vSQL & " UQty2, UQty3, Remark, StkNo, UUnit"
                    vSQL = vSQL & " FROM MATUSAGE ORDER BY MatName, ItemName"
                Case "KPORT"
                    vSQL = "SELECT KPort, KPortType, KPortName, PrintList, PrintItem, Remark"
                    vSQL = vSQL & " FROM KPORT  ORDER BY KPort"
                Case "SHIFT"
                    vSQL = "SELECT ShiftID, ShiftName, TimeB, TimeE, Remark"
                    vSQL = vSQL & " FROM SHIFT  ORDER BY ShiftID "
                Case "RPTTIMESET"
                    vSQL = "SELECT ListNo, RptTimeName, TimeB, TimeE, Remark"
                    vSQL = vSQL & "  From RPTTIMESET"
                    vSQL = vSQL & " ORDER BY ListNo"
                Case "xxCODETYPE"
                    vSQL = "SELECT CodeType, CodeDscp, SysFlag, CodeLen"
                    vSQL = vSQL & " FROM xxCODETYPE ORDER BY CodeType"
                Case "xxCODE"
                    vSQL = "SELECT CodeType, Code, Dscp, Remark, ProgCode "
                    vSQL = vSQL & " FROM xxCODE  ORDER BY CodeType, Code"
                Case "xxPARAM"
                    vSQL = "SELECT ParamID, ParamName, ParamValue, Remark"
                    vSQL = vSQL & " FROM xxPARAM  ORDER BY RNo"
                Case Else
                    ' Names without a case, such as APINI, are skipped with vsTmp empty and so
                    ' keep a blank status.
                    GoTo nextj
            End Select
            rs = goFC.Execute(vSQL, 0)
            If rs.EOF Then
                vsTmp = vsTable & "-" & _T("沒有資料", "")
            Else
                ' The section name is the table name and the fourth argument is True, as in
                ' DailyMenuBackup.
                If Not rs.WriteToFile(vsFilename, mOutputEncoding, vsTable, True, True, ",") Then
                    vsTmp = vsTable & "-" & _T("轉出錯誤", "")
                Else
                    fgList(j, 1) = _T("轉出", "") & "OK"
                End If
            End If
nextj:
            ' Success was already marked above; only failures are written here.
            If vsTmp <> "" Then
                fgList(j, 1) = _T("異常", "")
                fgList(j, 2) = vsTmp
            End If
            DoEvents()
        Next j
        ' Shown even when no row was selected.
        lblMsg.Text = _T("資料轉出到", "") & ":" & vsFilename
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("fmBK0104_cmdGenStoreMenu_Click")
        Resume Next
    End Sub

    ''' <summary>
    ''' Shows the time FileDateTime reports for the clicked row's file. On the header row the built
    ''' name is the header text plus .TXT, which does not normally exist, so nothing is shown.
    ''' </summary>
    Private Sub fgList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgList.Click
        On Error GoTo Err_Handler
        Dim vsFileName As String
        Dim vsFileTime As Date

        vsFileName = AddBackslash(txtDir.Text, "\") & fgList(fgList.Row, 0) & ".TXT"
        If FileExists(vsFileName) Then
            vsFileTime = FileDateTime(vsFileName)
            lblMsg.Text = _T("建檔日期", "") & ":" & vsFileTime
        End If
Exit_Handler:
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("fmBK0104_fgList_Click")
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens the current row's file through StartDoc. Rows = 1 means the grid holds only its
    ''' header, so there is nothing to open; the file's existence is not checked here.
    ''' </summary>
    Private Sub fgList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgList.DoubleClick
        On Error GoTo Err_Handler
        If fgList.Rows = 1 Then Exit Sub
        Dim vsFileName As String = AddBackslash(txtDir.Text, "\") & fgList(fgList.Row, 0) & ".TXT"
        lblMsg.Text = _T("瀏覽檔案", "") & ":" & vsFileName
        StartDoc(vsFileName, 1)
Exit_Handler:
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("fgList_DblClick")
        Resume Next
    End Sub

    Private Sub lblTitle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblTitle.Click
        On Error GoTo Err_Handler

Exit_Handler:
        On Error Resume Next
        Exit Sub
Err_Handler:
        ErrorProc("lblTitle_Click")
        Resume Next
    End Sub

    ''' <summary>
    ''' Fetches DDMenu_&lt;gStoreID&gt;.TXT from the FTP folder gsAP7UpDir into gWorkDir and loads
    ''' it with LoadDDMenu. Order: authorization check, confirmation, connect, make sure the folder
    ''' exists, download, close, then load. The menu-change flag is set only when the load succeeds.
    ''' </summary>
    Private Sub cmdDDMenuDownload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDDMenuDownload.Click
        '從FTP下載

        Dim vsFilename1 As String
        On Error GoTo Err_Handler
        Dim vMsg As String
        Dim ap As FitsFTP
        Dim vsAP7User As String
        Dim vsAP7Pwd As String
        Dim vbGetOK As Boolean

        '授權碼判斷
        If gsAP7CID = "" Then
            vMsg = _T("未設定授權碼, 無法作業", "")
            frmMsg.ShowMsg(vMsg, "", False)
            GoTo Exit_Handler
        End If

        vMsg = _T("店代號:", "") & gStoreID & vbCrLf
        vMsg = vMsg & _T("授權碼(AP7CID):", "") & gsAP7CID & vbCrLf
        vMsg = vMsg & _T("請注意本作業不能在營業中作!", "") & vbCrLf
        vMsg = vMsg & _T("要繼續作業嗎?", "")
        ' The prompt shows the store and authorization values and warns against running during
        ' business hours; declining ends the run.
        If Not frmSure.ShowMsg(vMsg, "", True) Then GoTo Exit_Handler

        cmdDDMenuDownload.Visible = False
        Cursor = Cursors.WaitCursor
        DoEvents()

        vsAP7User = "FTP_USER"
        vsAP7Pwd = "FTP_PASSWORD"

        ap = New FitsFTP(gsAP7Host, vsAP7User, vsAP7Pwd, "", "")
        ' A failed login jumps straight to Exit_Handler, past Close and past the load.
        If Not ap.Open() Then
            vMsg = _T("FTP登入失敗", "")
            WriteLog(vMsg)
            lblMsg.Text = vMsg
            GoTo Exit_Handler
        End If

        '檢查資料來源資料夾
        If Not ap.ChDir(gsAP7UpDir) Then
            If Not ap.MKDir(gsAP7UpDir) Then
                vMsg = _T("建立主機備份資料夾失敗:", "") & gsAP7UpDir
                WriteLog(vMsg)
                lblMsg.Text = vMsg
                GoTo Trm
            End If
            If Not ap.ChDir(gsAP7UpDir) Then
                vMsg = _T("下載資料夾檢查錯誤:", "") & gsAP7UpDir
                WriteLog(vMsg)
                lblMsg.Text = vMsg
                GoTo Trm
            End If
        End If
        vMsg = _T("下載資料夾檢查OK:", "") & gsAP7UpDir
        WriteLog(vMsg)

        '下載檔案
        Dim vsFile As String = ""
        vsFilename1 = ""

        vsFile = "DDMenu_" & gStoreID & ".TXT"
        ' vsFilename1 is the local path that the later existence check and LoadDDMenu use:
        ' gWorkDir, a backslash and the same file name requested from the host.
        vsFilename1 = gWorkDir & "\" & vsFile
        vbGetOK = ap.GetFile(gWorkDir, "DDMenu_" & gStoreID & ".TXT", Nothing, "")
        ' A failed download is only logged here; the user sees it in the check after Trm.
        If Not vbGetOK Then
            vMsg = _T("雲下載失敗:", "") & vsFile
            WriteLog(vMsg)
        Else
            vMsg = _T("雲備份OK: ", "") & gWorkDir & "\" & vsFile
            WriteLog(vMsg)
        End If

Trm:
        ' Reached after both a finished download and a folder failure, so the connection is closed
        ' in both cases.
        ap.Close()

        ' Loads only a file that this download fetched, never one left from an earlier run.
        If Not vbGetOK OrElse Not FileExists(vsFilename1) Then
            vMsg = _T("雲下載檔案錯誤:", "") & vsFilename1
            frmMsg.ShowMsg(vMsg, "", False)
            GoTo Exit_Handler
        End If

        ' LoadDDMenu gets False as its second argument, as in cmdLoadDDMenu.
        If Not LoadDDMenu(vsFilename1, False) Then
            vMsg = _T("備份檔更新失敗", "") & ": " & vsFilename1
            frmMsg.ShowMsg(vMsg, "", False)
        Else
            vMsg = _T("備份檔更新OK", "") & ": " & vsFilename1
            frmMsg.ShowMsg(vMsg, "", False)
            goFC.SetParamValue("SF_MenuChangeFlag", "Y")
        End If

Exit_Handler:
        On Error Resume Next
        ' Runs on every path, so the cursor and the hidden button always come back.
        ap = Nothing
        Cursor = Cursors.Default
        cmdDDMenuDownload.Visible = True
        Exit Sub
Err_Handler:
        ErrorProc("cmdDDMenuDownload_Click")
        Resume Next
    End Sub

    ''' <summary>
    ''' Rebuilds DDMenu_&lt;gStoreID&gt;.TXT in gWorkDir with DailyMenuBackup and uploads it to
    ''' gsAP7UpDir on the FTP host. The file is regenerated on each upload, so what is sent reflects
    ''' the current tables. Folder handling matches the download handler.
    ''' </summary>
    Private Sub cmdDDMenuUpload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDDMenuUpload.Click
        On Error GoTo Err_Handler
        Dim vsAP7User As String
        Dim vsAP7Pwd As String
        Dim ap As FitsFTP
        Dim vsFilename As String
        Dim vMsg As String

        vsFilename = ""

        '授權碼判斷
        If gsAP7CID = "" Then
            vMsg = _T("未設定授權碼, 無法作業", "")
            frmMsg.ShowMsg(vMsg, "", False)
            GoTo Exit_Handler
        End If

        vMsg = _T("店代號:", "") & gStoreID & vbCrLf
        vMsg = vMsg & _T("授權碼(AP7CID):", "") & gsAP7CID & vbCrLf
        vMsg = vMsg & _T("請確認是否正確", "")
        If Not frmSure.ShowMsg(vMsg, "", True) Then GoTo Exit_Handler

        cmdDDMenuUpload.Visible = False
        Cursor = Cursors.WaitCursor
        DoEvents()

        '先轉出資料到路徑
        vsFilename = gWorkDir & "\DDMenu_" & gStoreID & ".TXT"
        ' DailyMenuBackup sends every table to one path, so the old file is deleted first; a
        ' failed delete is ignored and normal error handling then resumes.
        If FileExists(vsFilename) Then
            '清除舊檔
            On Error Resume Next
            Kill(vsFilename)
            On Error GoTo Err_Handler
        End If
        ' Its Boolean result is not checked; the upload goes ahead with whatever was written.
        DailyMenuBackup(gStoreID, vsFilename)
        vMsg = _T("轉出DDMenu檔", "") & ":" & vsFilename
        lblMsg.Text = vMsg

        vsAP7User = "FTP_USER"
        vsAP7Pwd = "FTP_PASSWORD"

        ap = New FitsFTP(gsAP7Host, vsAP7User, vsAP7Pwd, "", "")
        ' A failed login ends the run at Exit_Handler without calling Close.
        If Not ap.Open() Then
            vMsg = _T("FTP登入失敗", "")
            WriteLog(vMsg)
            lblMsg.Text = vMsg
            GoTo Exit_Handler
        End If

        '檢查資料來源資料夾
        If Not ap.ChDir(gsAP7UpDir) Then
            If Not ap.MKDir(gsAP7UpDir) Then
                vMsg = _T("建立主機備份資料夾失敗:", "") & gsAP7UpDir
                WriteLog(vMsg)
                lblMsg.Text = vMsg
                GoTo Trm
            End If
            If Not ap.ChDir(gsAP7UpDir) Then
                vMsg = _T("下載資料夾檢查錯誤:", "") & gsAP7UpDir
                WriteLog(vMsg)
                lblMsg.Text = vMsg
                GoTo Trm
            End If
        End If
        vMsg = _T("下載資料夾檢查OK:", "") & gsAP7UpDir
        WriteLog(vMsg)

        '上傳檔案
        ' The remote name is the local file name without its folder.
        If Not ap.PutFile(vsFilename, GetFileName(vsFilename), vMsg) Then
            vMsg = _T("雲備份失敗:", "") & vsFilename
            WriteLog(vMsg)
        Else
            vMsg = _T("雲備份OK: ", "") & vsFilename
            WriteLog(vMsg)
        End If
        ' Shown after both success and failure; folder failures skip it and are shown only in
        ' lblMsg.
        frmMsg.ShowMsg(vMsg, "", False)

Trm:
        ' Closes the connection after the upload attempt and after a folder failure.
        ap.Close()

Exit_Handler:
        On Error Resume Next
        ' Restores the cursor and the upload button on every path.
        ap = Nothing
        Cursor = Cursors.Default
        cmdDDMenuUpload.Visible = True
        Exit Sub
Err_Handler:
        ErrorProc("cmdDDMenuUpload_Click")
        Resume Next
    End Sub
End Class
