''' <summary>
''' A small modal message: the text, an OK button and, where the caller lets the user decline, a
''' Cancel button. True when the user confirms.
''' </summary>
Public Class frmMsg
    Inherits Form

    Protected Shared Function Ask(ByVal pvMsg As String, ByVal pvTitle As String, ByVal pvYes As String, ByVal pvNo As String) As Boolean
        Using frm As New frmMsg
            frm.Text = If(pvTitle = "", App.Title, pvTitle)
            frm.FormBorderStyle = FormBorderStyle.FixedDialog
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.MinimizeBox = False
            frm.MaximizeBox = False
            frm.ClientSize = New Size(420, 200)
            frm.Font = New Font(frm.Font.FontFamily, 12)
            Dim lbl As New Label With {.Text = pvMsg, .Bounds = New Rectangle(12, 12, 396, 130), .TextAlign = ContentAlignment.MiddleCenter}
            Dim cmdYes As New Button With {.Text = If(pvYes = "", _T("確定", ""), pvYes), .Bounds = New Rectangle(100, 150, 100, 36), .DialogResult = DialogResult.OK}
            frm.Controls.AddRange({lbl, cmdYes})
            frm.AcceptButton = cmdYes
            If pvNo <> "" Then
                Dim cmdNo As New Button With {.Text = pvNo, .Bounds = New Rectangle(220, 150, 100, 36), .DialogResult = DialogResult.Cancel}
                frm.Controls.Add(cmdNo)
                frm.CancelButton = cmdNo
            Else
                cmdYes.Left = 160
            End If
            Return frm.ShowDialog() = DialogResult.OK
        End Using
    End Function

    ''' <summary>pbCancel: whether the user may decline.</summary>
    Public Shared Function ShowMsg(ByVal pvMsg As String, ByVal pvTitle As String, ByVal pbCancel As Boolean) As Boolean
        Return Ask(pvMsg, pvTitle, "", If(pbCancel, _T("取消", ""), ""))
    End Function
End Class

''' <summary>The question before a step that can't be undone: OK and Cancel, with the captions given.</summary>
Public Class frmSure
    Inherits frmMsg

    Public Shared Function Sure(ByVal pvMsg As String, ByVal pvTitle As String, ByVal pvYes As String, ByVal pvNo As String) As Boolean
        Return Ask(pvMsg, pvTitle, pvYes, If(pvNo = "", _T("取消", ""), pvNo))
    End Function
End Class
