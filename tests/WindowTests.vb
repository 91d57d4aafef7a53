Imports System.ComponentModel
Imports System.Reflection

Public Class WindowTests
    Shared ReadOnly Opened As String = Path.GetFullPath(App.Path & "/../opened.txt")

    ' A stand-in for the desktop's opener on PATH that writes down what it was asked to open.
    Shared Sub New()
        Dim vsBin As String = Path.GetFullPath(App.Path & "/../bin")
        Directory.CreateDirectory(vsBin)
        File.WriteAllText(vsBin & "/xdg-open", "#!/bin/sh" & vbLf & "echo ""$1"" >> " & Opened & vbLf)
        Process.Start("chmod", "+x " & vsBin & "/xdg-open").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", vsBin & ":" & Environment.GetEnvironmentVariable("PATH"))
    End Sub

    Sub New()
        NewDat()
        SaveSetting("AP7", "AP104", "txtDir", "")
        File.Delete(Opened)
    End Sub

    Shared Function OpenedFiles() As String
        For i As Integer = 1 To 100
            If File.Exists(Opened) Then Return File.ReadAllText(Opened)
            Threading.Thread.Sleep(50)
        Next
        Return ""
    End Function

    ' cmdSelectFile: the chosen folder is shown, saved and checked; a cancelled dialog changes nothing.
    <Fact>
    Sub SelectFolderSavesAndChecks()
        Txt("KPORT", "KPort")
        RunApp(Sub(f)
                   Answer(False, Sub(dlg) Return)
                   f.cmdSelectFile.PerformClick()
                   Assert.Equal("", f.txtDir.Text)
                   f.FolderBrowserDialog1.SelectedPath = Files
                   Answer(True, Sub(dlg) Return)
                   f.cmdSelectFile.PerformClick()
                   Assert.Equal(Files, f.txtDir.Text)
                   Assert.Equal({"V", "KPORT.TXT", "-"}, {f.fgList(6, 1), f.fgList(6, 2), f.fgList(5, 1)})
               End Sub)
        Assert.Equal(Files, GetSetting("AP7", "AP104", "txtDir", ""))
    End Sub

    ' fgList: a click shows the selected file's date, a double-click opens it.
    <Fact>
    Sub RowShowsDateAndOpensFile()
        Txt("MATLIST", "MatNo")
        SaveSetting("AP7", "AP104", "txtDir", Files)
        RunApp(Sub(f)
                   f.fgList.Row = 7
                   Raise(f.fgList, "Click")
                   Assert.Equal("建檔日期:" & File.GetLastWriteTime(Files & "/MATLIST.TXT").ToString(), f.lblMsg.Text)
                   Raise(f.fgList, "DoubleClick")
               End Sub)
        Assert.Equal(Files & "/MATLIST.TXT", OpenedFiles().Trim())
    End Sub

    ' lblDate and lblMode: the date opens the log; the user label, with no error file yet, says it
    ' is missing.
    <Fact>
    Sub LabelsOpenLogOrSayMissing()
        RunApp(Sub(f)
                   Raise(f.lblMode, "DoubleClick")
                   Assert.Equal("沒找到檔案:" & gERRFile, f.lblMsg.Text)
                   Raise(f.lblDate, "DoubleClick")
               End Sub)
        Assert.Equal(gLOGFile.Replace("\", "/"), OpenedFiles().Trim())
    End Sub

    ' lblProgID: the program id's tooltip becomes the program file's time.
    <Fact>
    Sub ProgramIdShowsFileTime()
        RunApp(Sub(f)
                   Raise(f.lblProgID, "Click")
                   Dim evs As EventHandlerList = CType(GetType(Component).GetProperty("Events", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f.lblProgID), EventHandlerList)
                   Dim key As Object = GetType(Control).GetField("MouseEnterEvent", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
                   Dim tips = evs(key).GetInvocationList().Select(Function(d) d.Target).OfType(Of ToolTip)()
                   Assert.Equal(File.GetCreationTime(App.Path & "/AP104.exe").ToString(), tips.Last().GetToolTip(f.lblProgID))
               End Sub)
    End Sub

    ' The start as a user runs it: the program opens its window, and 結束 ends it.
    <Fact>
    Sub ExitEndsTheProgram()
        Dim p As Process = Process.Start("mono", App.Path & "/AP104.exe")
        Dim vsClick As String = "w=$(xdotool search --sync --onlyvisible --name '^AP104$' | head -1); eval $(xdotool getwindowgeometry --shell $w); " &
                                "xdotool mousemove $((X + WIDTH * 927 / 1000)) $((Y + HEIGHT * 96 / 100)) click 1"
        Dim xdo As Process = Process.Start("timeout", "30 bash -c """ & vsClick & """")
        xdo.WaitForExit()
        Assert.True(p.WaitForExit(20000))
        Assert.Equal(0, p.ExitCode)
    End Sub
End Class
