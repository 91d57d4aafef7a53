Imports System.IO
Imports System.Text
Imports Mono.Data.Sqlite

''' <summary>
''' The connection to the store's database, a SQLite file. SQL holds the statement that an
''' Execute with an empty one runs.
''' </summary>
Public Class FitsConn
    Public SQL As String = ""
    Private mConn As SqliteConnection

    Public Sub New(ByVal pvDBFile As String)
        ' The native library takes the path as it is, so its separators are made the system's.
        mConn = New SqliteConnection("Data Source=" & pvDBFile.Replace("\"c, Path.DirectorySeparatorChar))
        mConn.Open()
    End Sub

    ''' <summary>
    ''' Runs the statement (.SQL when it is empty) with its values bound to @p0, @p1 ... in order,
    ''' and returns the rows it selects. piRecAffected gets the rows that it changed. A failing
    ''' statement raises.
    ''' </summary>
    Public Function Execute(ByVal pvSQL As String, ByRef piRecAffected As Integer, ByVal ParamArray pvValues() As Object) As FitsRS
        If pvSQL = "" Then pvSQL = SQL
        Using cmd As New SqliteCommand(pvSQL, mConn)
            For i As Integer = 0 To pvValues.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, pvValues(i))
            Next
            Using rdr As SqliteDataReader = cmd.ExecuteReader()
                Dim rs As New FitsRS(rdr)
                rdr.Close()
                piRecAffected = Math.Max(rdr.RecordsAffected, 0)
                Return rs
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Loads a text file into the table: its header line names the columns, each line after it is
    ''' a row. piRecCount gets the rows loaded; False when the load fails, and then none is kept.
    ''' </summary>
    Public Function LoadText(ByVal pvFile As String, ByVal pvTable As String, ByRef piRecCount As Integer, ByRef piRecAffected As Integer, ByVal poEncoding As Encoding) As Boolean
        On Error GoTo Err_Handler
        LoadText = LoadLines(File.ReadAllLines(pvFile, poEncoding), pvTable, piRecCount)
        piRecAffected = piRecCount
        Exit Function
Err_Handler:
        ErrorProc("FitsConn_LoadText")
    End Function

    ''' <summary>The lines of one table, a header line first, as LoadText reads them.</summary>
    Friend Function LoadLines(ByVal pvLines() As String, ByVal pvTable As String, ByRef piRecCount As Integer) As Boolean
        piRecCount = 0
        If pvLines.Length = 0 Then Return True
        Dim vsCols() As String = Split(pvLines(0), ",")
        Dim vsMarks As String = ""
        For i As Integer = 0 To vsCols.Length - 1
            vsCols(i) = UnQuot(Trim(vsCols(i)))
            vsMarks = vsMarks & If(i > 0, ", ", "") & "@p" & i
        Next
        Dim vsInsert As String = "INSERT INTO " & pvTable & " (" & Join(vsCols, ", ") & ") VALUES (" & vsMarks & ")"
        Dim tx As SqliteTransaction = mConn.BeginTransaction()
        Try
            For Each vsLine As String In pvLines.Skip(1)
                If vsLine = "" Then Continue For
                Dim voValues As List(Of Object) = SplitLine(vsLine)
                Do While voValues.Count < vsCols.Length
                    voValues.Add(DBNull.Value)
                Loop
                Execute(vsInsert, 0, voValues.Take(vsCols.Length).ToArray())
                piRecCount = piRecCount + 1
            Next
            tx.Commit()
            Return True
        Catch ex As Exception
            tx.Rollback()
            piRecCount = 0
            WriteLog(pvTable & ": " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The values of a line as WriteToFile writes them: separated by commas, each between double
    ''' quotes, an empty unquoted one being NULL.
    ''' </summary>
    Private Function SplitLine(ByVal pvLine As String) As List(Of Object)
        Dim voValues As New List(Of Object)
        Dim i As Integer = 0
        Do
            Dim j As Integer = i
            If j < pvLine.Length AndAlso pvLine(j) = """"c Then
                j = j + 1
                Do While j < pvLine.Length
                    If pvLine(j) = """"c Then
                        If j + 1 < pvLine.Length AndAlso pvLine(j + 1) = """"c Then j = j + 1 Else Exit Do
                    End If
                    j = j + 1
                Loop
            End If
            j = pvLine.IndexOf(","c, Math.Min(j, pvLine.Length))
            If j < 0 Then j = pvLine.Length
            Dim vsValue As String = pvLine.Substring(i, j - i)
            voValues.Add(If(vsValue = "", CObj(DBNull.Value), UnQuot(vsValue)))
            i = j + 1
        Loop While i <= pvLine.Length
        Return voValues
    End Function

    ''' <summary>Sets the xxPARAM row's ParamValue, adding the row where there is none.</summary>
    Public Sub SetParamValue(ByVal pvParamID As String, ByVal pvValue As String)
        Dim n As Integer
        Execute("UPDATE xxPARAM SET ParamValue = @p0 WHERE ParamID = @p1", n, pvValue, pvParamID)
        If n = 0 Then Execute("INSERT INTO xxPARAM (ParamID, ParamValue) VALUES (@p0, @p1)", n, pvParamID, pvValue)
    End Sub
End Class

''' <summary>The rows that a statement selected, read from the first one on.</summary>
Public Class FitsRS
    Private mCols As New List(Of String)
    Private mRows As New List(Of Object())

    Friend Sub New(ByVal rdr As SqliteDataReader)
        For i As Integer = 0 To rdr.FieldCount - 1
            mCols.Add(rdr.GetName(i))
        Next
        Do While rdr.Read()
            Dim voRow(rdr.FieldCount - 1) As Object
            rdr.GetValues(voRow)
            mRows.Add(voRow)
        Loop
    End Sub

    Public ReadOnly Property EOF As Boolean
        Get
            Return mRows.Count = 0
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal pvCol As String) As Object
        Get
            Return mRows(0)(mCols.FindIndex(Function(c) String.Compare(c, pvCol, True) = 0))
        End Get
    End Property

    ''' <summary>
    ''' Writes the rows: a line [TAG] first where a tag is given, the column names where a header
    ''' is asked for, then a line a row with each value in double quotes and NULL left empty.
    ''' </summary>
    Public Function WriteToFile(ByVal pvFile As String, ByVal poEncoding As Encoding, ByVal pvTag As String, ByVal pbAppend As Boolean, ByVal pbHeader As Boolean, ByVal pvSep As String) As Boolean
        On Error GoTo Err_Handler
        WriteToFile = False
        Using sw As New StreamWriter(pvFile, pbAppend, poEncoding)
            If pvTag <> "" Then sw.WriteLine("[" & pvTag & "]")
            If pbHeader Then sw.WriteLine(Join(mCols.ToArray(), pvSep))
            For Each voRow As Object() In mRows
                sw.WriteLine(Join(voRow.Select(Function(v) If(IsDBNull(v), "", """" & Replace(CStr(v), """", """""") & """")).ToArray(), pvSep))
            Next
        End Using
        WriteToFile = True
        Exit Function
Err_Handler:
        ErrorProc("FitsRS_WriteToFile")
    End Function
End Class

''' <summary>One row of xxPARAM.</summary>
Public Class xxPARAM
    Public ParamID As String
    Public ParamName As String
    Public ParamValue As String
    Public Remark As String
    Public RNo As Integer

    ''' <summary>RNo 0 adds the row with the next RNo; any other updates that row.</summary>
    Public Sub Save(ByVal fc As FitsConn)
        If RNo = 0 Then
            fc.Execute("INSERT INTO xxPARAM (ParamID, ParamName, ParamValue, Remark) VALUES (@p0, @p1, @p2, @p3)", 0, ParamID, ParamName, ParamValue, Remark)
        Else
            fc.Execute("UPDATE xxPARAM SET ParamID = @p0, ParamName = @p1, ParamValue = @p2, Remark = @p3 WHERE RNo = @p4", 0, ParamID, ParamName, ParamValue, Remark, RNo)
        End If
    End Sub
End Class
