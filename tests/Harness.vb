Imports System.Reflection

''' <summary>
''' Runs the program as a user does: a fresh DAT beside the runner's folder, the start through
''' Sub Main, clicks on the open window, and answers to the dialogs it opens.
''' </summary>
Module Harness
    Public ReadOnly Root As String = Path.GetFullPath(App.Path & "/../../..")
    Public ReadOnly Dat As String = Path.GetFullPath(App.Path & "/../DAT")
    Public ReadOnly Work As String = Path.GetFullPath(App.Path & "/../WORK")
    Public ReadOnly Files As String = Path.GetFullPath(App.Path & "/../FILES")

    ' The shipped INI, an empty database from the shipped schema with OPDATE set, empty folders
    ' for the data files and the work files.
    Sub NewDat()
        For Each vsDir As String In {Dat, Files, Work}
            If Directory.Exists(vsDir) Then Directory.Delete(vsDir, True)
            Directory.CreateDirectory(vsDir)
        Next
        File.Copy(Root & "/DAT/AP7.INI", Dat & "/AP7.INI")
        Dim fc As New FitsConn(Dat & "/AP7.db")
        fc.Execute(File.ReadAllText(Root & "/DAT/AP7.sql"), 0)
        fc.SetParamValue("OPDATE", "2026-12-15")
    End Sub

    Sub RunApp(ByVal act As Action(Of fmAP104))
        Dim err As Exception = Nothing
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim f As fmAP104 = Application.OpenForms.OfType(Of fmAP104)().FirstOrDefault()
                               ' initForm enables the sizer as its last step.
                               If f Is Nothing OrElse Not f.C1SizerLight1.Enabled Then Exit Sub
                               t.Stop()
                               Try
                                   act(f)
                               Catch ex As Exception
                                   err = ex
                               End Try
                               f.Close()
                           End Sub
        t.Start()
        modAP104.Main()
        t.Dispose()
        If err IsNot Nothing Then Throw New TargetInvocationException(err)
    End Sub

    ' Answers the next message (or, given a step to fill it in, the next folder or file dialog)
    ' with its accept button, or its cancel button; the list gets the message's text.
    Function Answer(ByVal yes As Boolean, Optional ByVal prepare As Action(Of Form) = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim dlg As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso (TypeOf f Is frmMsg) = (prepare Is Nothing))
                               If dlg Is Nothing Then Exit Sub
                               t.Stop()
                               seen.AddRange(dlg.Controls.OfType(Of Label)().Select(Function(l) l.Text))
                               If prepare IsNot Nothing Then prepare(dlg)
                               Dim cmd As IButtonControl = If(yes, dlg.AcceptButton, dlg.CancelButton)
                               If cmd Is Nothing Then cmd = dlg.Controls.OfType(Of Button)().First(Function(b) b.Text = If(yes, "OK", "Cancel"))
                               cmd.PerformClick()
                           End Sub
        t.Start()
        Return seen
    End Function

    Sub Raise(ByVal ctl As Control, ByVal vsEvent As String)
        GetType(Control).GetMethod("On" & vsEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, {EventArgs.Empty})
    End Sub

    Function Value(ByVal vsSQL As String) As String
        Dim rs As FitsRS = goFC.Execute(vsSQL, 0)
        Return If(rs.EOF, Nothing, rs("v").ToString())
    End Function
End Module

Module Data
    ' A row in each of the 13 tables; the MENUITEM row has no CtrlFlag.
    Sub Seed()
        goFC.Execute("INSERT INTO TBLAREA VALUES ('1', '大廳', 'a,""b""')", 0)
        goFC.Execute("INSERT INTO TBLINFO (AreaNo, TblNo, TblName) VALUES ('1', 'A1', '一桌')", 0)
        goFC.Execute("INSERT INTO MENUTYPE (TypeNo, TypeName) VALUES ('01', '主餐')", 0)
        goFC.Execute("INSERT INTO MENUITEM (TypeNo, ItemNo, ItemName, Price1) VALUES ('01', '001', '牛肉麵', 120)", 0)
        For Each vsTable As String In {"MENUNOTE", "KPORT", "MATLIST", "MATUSAGE", "RPTTIMESET", "xxCODETYPE", "xxCODE", "SHIFT"}
            goFC.Execute("INSERT INTO " & vsTable & " DEFAULT VALUES", 0)
        Next
        goFC.SetParamValue("SF_StoreName", "本店")
    End Sub

    Function Count(ByVal vsTable As String) As Integer
        Return CInt(Value("SELECT COUNT(*) AS v FROM " & vsTable))
    End Function

    Sub Txt(ByVal vsName As String, ByVal ParamArray vsLines() As String)
        File.WriteAllLines(Files & "/" & vsName & ".TXT", vsLines)
    End Sub
End Module
