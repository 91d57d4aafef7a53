<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests
    ' The window lists the 14 files, V for a NAME.TXT in the saved folder and - for one missing.
    <Fact>
    Sub StartListsFilesWithTheirState()
        ' The database and the saved folder are prepared before RunApp because the window reads
        ' them while starting.
        NewDat()
        ' A header line alone is enough for the row to show V and the file name.
        File.WriteAllText(Files & "/MENUITEM.TXT", "TypeNo" & vbCrLf)
        SaveSetting("AP7", "AP104", "txtDir", Files)
        RunApp(Sub(f)
                   Assert.Equal(15, f.fgList.Rows)
                   Assert.Equal("資料檔名", f.fgList(0, 0))
                   Assert.Equal({"TBLAREA", "V", "-"}, {f.fgList(1, 0), f.fgList(4, 1), f.fgList(1, 1)})
                   Assert.Equal("MENUITEM.TXT", f.fgList(4, 2))
                   Assert.Equal("APINI", f.fgList(14, 0))
                   Assert.Equal("U.211227", f.lblMsg.Text)
                   Assert.Equal("ADMIN", f.lblMode.Text)
                   Assert.Equal(Format(Now, "yyyy-MM-dd"), f.lblDate.Text)
               End Sub)
        ' Read after the window has closed: gOPDate holds the OPDATE stored by NewDat.
        Assert.Equal("2026-12-15", gOPDate)
        ' The start writes the version text into the log file.
        Assert.Contains(": U.211227", File.ReadAllText(gLOGFile))
    End Sub
End Class
