''' <summary>
''' Drives the import and export buttons of fmAP104 against a fresh database and a folder of text
''' files, then checks the grid's status cells, the table contents and the files written. For each
''' test the constructor rebuilds DAT, FILES and WORK through NewDat and saves FILES as txtDir, so
''' files written with Txt before RunApp already exist when the window opens. Inside RunApp, Seed
''' puts one row in each table, and the checks read back through Value and Count on goFC. Answer
''' must be started before the click whose dialog it is to answer.
''' </summary>
Public Class LoadExportTests
    ''' <summary>
    ''' These are the nine tables the menu load and save buttons handle; TBLAREA and TBLINFO are not
    ''' among them.
    ''' </summary>
    Shared ReadOnly Shared9 As String() = {"MENUTYPE", "MENUITEM", "MENUNOTE", "MATLIST", "MATUSAGE", "RPTTIMESET", "xxCODETYPE", "xxCODE", "SHIFT"}

    Sub New()
        NewDat()
        SaveSetting("AP7", "AP104", "txtDir", Files)
    End Sub

    ' cmdLoadMenu: the nine shared tables are emptied and loaded; the per-store rows are left alone. A
    ' table that fails (here one missing from the database) shows on its row and the rest go on.
    <Fact>
    Sub LoadMenuReplacesTheSharedTables()
        ' Every shared table, plus TBLAREA and xxPARAM, gets a one-column Remark file, so the row
        ' states show which files the button used and which it skipped.
        For Each vsName As String In Shared9.Concat({"TBLAREA", "xxPARAM"})
            Txt(vsName, "Remark", """new""")
        Next
        ' In the second row the quotes are doubled inside a quoted field, so it must load as a
        ' "b", c with the comma kept.
        Txt("MENUITEM", "TypeNo,ItemNo,ItemName", """01"",""002"",""湯麵""", """01"",""003"",""a """"b"""", c""")
        File.Delete(Files & "/SHIFT.TXT")
        RunApp(Sub(f)
                   Seed()
                   ' Dropping MENUNOTE makes its load fail, so row 5 shows the error while the
                   ' tables after it still load.
                   goFC.Execute("DROP TABLE MENUNOTE", 0)
                   f.cmdLoadMenu.PerformClick()
                   ' Rows 1 and 13 (TBLAREA and xxPARAM) are skipped by this button; rows 3 and 4
                   ' are loaded.
                   Assert.Equal({"不處理", "不處理", "載入OK", "載入OK"}, {f.fgList(1, 1), f.fgList(13, 1), f.fgList(3, 1), f.fgList(4, 1)})
                   ' Column 2 holds the number of rows loaded, here the two data lines of
                   ' MENUITEM.TXT.
                   Assert.Equal("2", f.fgList(4, 2))
                   Assert.Equal({"異常", "轉置失敗", "異常", "檔案不存在"}, {f.fgList(5, 1), f.fgList(5, 2), f.fgList(12, 1), f.fgList(12, 2)})
                   Assert.Equal("a ""b"", c", Value("SELECT ItemName AS v FROM MENUITEM WHERE ItemNo = '003'"))
                   ' Value turns a NULL into "" as well, so this only shows that CtrlFlag holds no
                   ' text.
                   Assert.Equal("", Value("SELECT CtrlFlag AS v FROM MENUITEM WHERE ItemNo = '002'"))
                   Assert.Equal("new", Value("SELECT Remark AS v FROM MENUTYPE"))
                   ' SHIFT keeps its seeded row because its file is missing, TBLAREA and TBLINFO
                   ' keep theirs as per-store tables, and MENUTYPE holds only the row from its
                   ' file.
                   Assert.Equal({1, 1, 1, 1}, {Count("MENUTYPE"), Count("SHIFT"), Count("TBLAREA"), Count("TBLINFO")})
                   Assert.Equal("Y", Value("SELECT ParamValue AS v FROM xxPARAM WHERE ParamID = 'SF_MenuChangeFlag'"))
               End Sub)
    End Sub

    ' An open order makes cmdLoadMenu and cmdEXEC ask first; No changes nothing.
    <Fact>
    Sub OpenOrderAsksAndNoChangesNothing()
        ' A 09 row that would replace the seeded 01 if either button went ahead.
        Txt("MENUTYPE", "TypeNo", """09""")
        RunApp(Sub(f)
                   Seed()
                   goFC.Execute("INSERT INTO ORDERH VALUES ('P1', NULL)", 0)
                   For Each cmd As Button In {f.cmdLoadMenu, f.cmdEXEC}
                       ' False picks the cancel button, declining the question.
                       Dim seen As List(Of String) = Answer(False)
                       cmd.PerformClick()
                       Assert.Contains("還有未結帳資料", seen.Single())
                       Assert.Equal("01", Value("SELECT TypeNo AS v FROM MENUTYPE"))
                   Next
                   ' Value returns Nothing only when no row matches, so the flag row was never
                   ' written.
                   Assert.Null(Value("SELECT ParamValue AS v FROM xxPARAM WHERE ParamID = 'SF_MenuChangeFlag'"))
               End Sub)
    End Sub

    ' cmdLoadFile: the selected file alone, after asking whether to clear; kept rows of xxPARAM are updated
    ' in place and OPDATE keeps its value; APINI replaces DAT/AP7.INI.
    <Fact>
    Sub LoadFileLoadsTheSelectedRow()
        ' The file's OPDATE must be ignored and its SF_O'K applied; the apostrophe tests the
        ' quoting of the value in the load's SQL.
        Txt("xxPARAM", "ParamID,ParamName,ParamValue,Remark", """OPDATE"",""營業日"",""2020-01-01"",""""", """SF_O'K"",""稅"",""5"",""""")
        Txt("APINI", "[AP7]", "StoreID=B02")
        RunApp(Sub(f)
                   Seed()
                   goFC.SetParamValue("SF_O'K", "0")
                   ' Row 13 is xxPARAM; cmdLoadFile loads only the selected row.
                   f.fgList.Row = 13
                   ' Declining the clear question keeps existing rows, so SF_StoreName from Seed
                   ' must survive.
                   Dim seen As List(Of String) = Answer(False)
                   f.cmdLoadFile.PerformClick()
                   Assert.Contains("是否要清除現有資料?", seen.Single())
                   Assert.Equal({"OK", "2"}, {f.fgList(13, 1), f.fgList(13, 2)})
                   Assert.Equal("2026-12-15", Value("SELECT ParamValue AS v FROM xxPARAM WHERE ParamID = 'OPDATE'"))
                   Assert.Equal("5", Value("SELECT ParamValue AS v FROM xxPARAM WHERE ParamID = 'SF_O''K'"))
                   Assert.Equal("本店", Value("SELECT ParamValue AS v FROM xxPARAM WHERE ParamID = 'SF_StoreName'"))
                   Assert.Equal(4, Count("xxPARAM"))
                   ' Row 14 is APINI, whose file replaces DAT/AP7.INI.
                   f.fgList.Row = 14
                   f.cmdLoadFile.PerformClick()
                   Assert.Contains("StoreID=B02", File.ReadAllText(Dat & "/AP7.INI"))
               End Sub)
    End Sub

    ' Without a folder every load and export button asks for one; the exports check that it exists.
    <Fact>
    Sub ButtonsNeedAFolder()
        SaveSetting("AP7", "AP104", "txtDir", "")
        RunApp(Sub(f)
                   For Each cmd As Button In {f.cmdLoadMenu, f.cmdLoadFile, f.cmdSaveMenu, f.cmdGenDDMenu, f.cmdGenStoreFile, f.cmdEXEC}
                       ' Cleared before each click so the check sees only that click's message.
                       f.lblMsg.Text = ""
                       cmd.PerformClick()
                       Assert.Equal("請先選擇目錄", f.lblMsg.Text)
                   Next
                   f.txtDir.Text = Files & "/none"
                   f.cmdGenDDMenu.PerformClick()
                   ' The message shows the folder with a backslash appended.
                   Assert.Equal("目錄不存在:" & Files & "/none\", f.lblMsg.Text)
               End Sub)
    End Sub

    ' cmdSaveMenu: the nine shared tables as NAME.TXT, a header line and each value in double quotes.
    <Fact>
    Sub SaveMenuWritesTheSharedTables()
        RunApp(Sub(f)
                   Seed()
                   f.cmdSaveMenu.PerformClick()
               End Sub)
        ' Empty values are written without quotes, and the number 120 is quoted like text.
        Assert.Equal({"TypeNo,ItemNo,ItemName,ItemCode,ItemType,Price1,Price2,Price3,KPtype,OpenCode,ImgFile,Remark,CtrlFlag,AvailTime",
                      """01"",""001"",""牛肉麵"",,,""120"",,,,,,,,"}, File.ReadAllLines(Files & "/MENUITEM.TXT"))
        ' Only the nine shared tables are written, so TBLAREA.TXT must not exist.
        Assert.Equal(9, Directory.GetFiles(Files).Length)
        Assert.False(File.Exists(Files & "/TBLAREA.TXT"))
    End Sub

    ' cmdGenDDMenu and cmdLoadDDMenu: every table as a tagged section of DDMenu_<StoreID>.TXT, and
    ' that file loaded back into the emptied tables.
    <Fact>
    Sub DDMenuExportsAndLoadsBack()
        RunApp(Sub(f)
                   Seed()
                   f.cmdGenDDMenu.PerformClick()
                   Dim vsFile As String = Files & "/DDMenu_A01.TXT"
                   Dim vsLines() As String = File.ReadAllLines(vsFile)
                   ' The Remark a,"b" becomes a single quoted field with its inner quotes doubled.
                   Assert.Equal({"[TBLAREA]", "AreaNo,AreaName,Remark", """1"",""大廳"",""a,""""b"""""""}, vsLines.Take(3))
                   ' One bracketed header for each of the thirteen tables Seed fills.
                   Assert.Equal(13, vsLines.Count(Function(l) l.StartsWith("[")))
                   For Each vsTable As String In {"TBLAREA", "TBLINFO", "MENUITEM", "xxPARAM"}
                       goFC.Execute("DELETE FROM " & vsTable, 0)
                   Next
                   ' With a prepare step, Answer waits for a modal form that is not frmMsg: the
                   ' file dialog's second ComboBox of exactly that type gets the path. The plain
                   ' Answer below accepts the message shown after the load.
                   Answer(True, Sub(dlg) dlg.Controls.OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox))(1).Text = vsFile)
                   Dim seen As List(Of String) = Answer(True)
                   f.cmdLoadDDMenu.PerformClick()
                   Assert.Contains("DDMenu檔轉入OK", seen.Single())
                   Assert.Equal("a,""b""", Value("SELECT Remark AS v FROM TBLAREA"))
                   Assert.Equal({1, 1, 1}, {Count("TBLINFO"), Count("MENUITEM"), Count("SHIFT")})
                   ' SF_StoreName returns, so the xxPARAM section carried the parameter rows.
                   Assert.Equal("本店", Value("SELECT ParamValue AS v FROM xxPARAM WHERE ParamID = 'SF_StoreName'"))
               End Sub)
    End Sub

    ' cmdGenStoreFile and cmdEXEC: all fourteen files written, then loaded back over changed tables.
    <Fact>
    Sub StoreFilesExportAndLoadBack()
        RunApp(Sub(f)
                   Seed()
                   ' An empty Remark, as opposed to NULL, lets the reload show that '' and NULL
                   ' stay distinct.
                   goFC.Execute("UPDATE MENUTYPE SET Remark = ''", 0)
                   f.cmdGenStoreFile.PerformClick()
                   ' Thirteen table files plus APINI.TXT, which must equal AP7.INI.
                   Assert.Equal(14, Directory.GetFiles(Files).Length)
                   Assert.Equal(File.ReadAllText(Dat & "/AP7.INI"), File.ReadAllText(Files & "/APINI.TXT"))
                   goFC.Execute("UPDATE MENUITEM SET ItemName = 'x'", 0)
                   goFC.Execute("DELETE FROM TBLAREA", 0)
                   ' Changed after the export, so the reload must restore 2026-12-15.
                   goFC.SetParamValue("OPDATE", "2026-12-16")
                   f.cmdEXEC.PerformClick()
                   Assert.Equal("載入作業完成", f.lblMsg.Text)
                   Assert.Equal("牛肉麵", Value("SELECT ItemName AS v FROM MENUITEM"))
                   ' quote() shows '' for the empty Remark and NULL for Discount, which was never
                   ' set.
                   Assert.Equal("''NULL", Value("SELECT quote(Remark) || quote(Discount) AS v FROM MENUTYPE"))
                   Assert.Equal("a,""b""", Value("SELECT Remark AS v FROM TBLAREA"))
                   Assert.Equal("2026-12-15", Value("SELECT ParamValue AS v FROM xxPARAM WHERE ParamID = 'OPDATE'"))
                   Assert.Equal({"載入OK", "1"}, {f.fgList(14, 1), f.fgList(14, 2)})
               End Sub)
    End Sub
End Class
