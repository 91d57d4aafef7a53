' Shared read-only properties report facts about the running application: its startup folder,
' assembly name, version, title, the executable's last write time, and whether another process
' shares its name. CommException is an ApplicationException that only carries a reason message.
Option Strict On
Friend Class App
    Public Shared ReadOnly Property Path() As String
        Get
            Return System.Windows.Forms.Application.StartupPath
        End Get
    End Property


    Public Shared ReadOnly Property EXEName() As String
        Get
            Return My.Application.Info.AssemblyName
        End Get
    End Property

    Public Shared ReadOnly Property Version() As String
        Get
            Return My.Application.Info.Version.ToString
        End Get
    End Property

    Public Shared ReadOnly Property Title() As String
        Get
            Return My.Application.Info.Title
        End Get
    End Property

    Public Shared ReadOnly Property UpdateDate() As String
        Get
            ' The executable is assumed to sit in the startup folder, named after the assembly
            ' plus ".exe"; its time is formatted with a 24-hour clock.
            Dim strFile As String = Path & "\" & EXEName & ".exe"
            Dim tFile As New System.IO.FileInfo(strFile)
            Return Format((tFile.LastWriteTime), "yyyy-MM-dd HH:mm:ss")
        End Get
    End Property

    ''' <summary>
    ''' 프로그램이 실행 중인지 유무를 확인
    ''' </summary>
    Public Shared ReadOnly Property PrevInstance() As Boolean
        Get
            Dim procName As String = EXEName
            Dim procList() As System.Diagnostics.Process = System.Diagnostics.Process.GetProcessesByName(procName)
            ' The current process usually appears in this list itself, so a count above one
            ' signals another instance.
            If procList.Length > 1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property


End Class

Class CommException
    Inherits ApplicationException
    Sub New(ByVal Reason As String)
        MyBase.New(Reason)
    End Sub
End Class
