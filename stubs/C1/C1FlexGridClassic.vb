' Stand-in for the ComponentOne classic flex grid (C1.Win.C1FlexGrid.Classic), which no registry
' here serves: a ListView in details view. Row 0 is the header (the column captions) and rows
' 1 and up are the list's items.
Namespace C1.Win.C1FlexGrid

    Public Enum VisualStyle
        Office2010Blue = 5
    End Enum

    Namespace Classic

        Public Enum SelModeSettings
            flexSelectionListBox = 3
        End Enum

        Public Class C1FlexGridClassic
            Inherits ListView
            Implements ISupportInitialize

            Private mSelectionMode As SelModeSettings
            Private mRowHeightMin As Integer

            ''' <summary>
            ''' In this stub these properties are only stored and none of them changes the list,
            ''' unlike the ComponentOne grid, where FixedCols keeps that many leftmost columns fixed
            ''' and GridColorFixed colours the grid lines of the fixed cells.
            ''' </summary>
            Public Property ColumnInfo As String
            Private mExtendLastCol As Boolean
            Public Property FixedCols As Integer
            Public Property GridColorFixed As Color
            Public Property NodeClosedPicture As Image
            Public Property NodeOpenPicture As Image
            Public Property OutlineCol As Integer
            Public Property StyleInfo As String
            Public Property TreeColor As Color
            Public Property VisualStyle As VisualStyle

            Public Sub New()
                View = View.Details
                FullRowSelect = True
                GridLines = True
                HideSelection = False
                MultiSelect = False
            End Sub

            Public Property Cols As Integer
                Get
                    Return Columns.Count
                End Get
                Set(ByVal value As Integer)
                    Do While Columns.Count < value
                        Columns.Add("")
                    Loop
                    Do While Columns.Count > value
                        Columns.RemoveAt(Columns.Count - 1)
                    Loop
                    FitLastCol()
                End Set
            End Property

            ' Setting 1 leaves only the header row.
            Public Property Rows As Integer
                Get
                    Return Items.Count + 1
                End Get
                Set(ByVal value As Integer)
                    Do While Items.Count > value - 1
                        Items.RemoveAt(Items.Count - 1)
                    Loop
                    Do While Items.Count < value - 1
                        AddItem("")
                    Loop
                End Set
            End Property

            ' The current row: the focused item, else the first selected one, else 0.
            Public Property Row As Integer
                Get
                    If FocusedItem IsNot Nothing Then Return FocusedItem.Index + 1
                    If SelectedIndices.Count > 0 Then Return SelectedIndices(0) + 1
                    Return 0
                End Get
                Set(ByVal value As Integer)
                    SelectedItems.Clear()
                    If value < 1 OrElse value > Items.Count Then Exit Property
                    Items(value - 1).Selected = True
                    FocusedItem = Items(value - 1)
                End Set
            End Property

            Public Property ColWidth(ByVal col As Integer) As Integer
                Get
                    Return Columns(col).Width
                End Get
                Set(ByVal value As Integer)
                    Columns(col).Width = value
                    FitLastCol()
                End Set
            End Property

            ' The last column takes the width that the others leave.
            Public Property ExtendLastCol As Boolean
                Get
                    Return mExtendLastCol
                End Get
                Set(ByVal value As Boolean)
                    mExtendLastCol = value
                    FitLastCol()
                End Set
            End Property

            Private Sub FitLastCol()
                If Not mExtendLastCol OrElse Columns.Count = 0 Then Exit Sub
                Dim viUsed As Integer = 0
                For c As Integer = 0 To Columns.Count - 2
                    viUsed = viUsed + Columns(c).Width
                Next
                Columns(Columns.Count - 1).Width = Math.Max(ClientSize.Width - viUsed - SystemInformation.VerticalScrollBarWidth, 20)
            End Sub

            Protected Overrides Sub OnResize(ByVal e As EventArgs)
                MyBase.OnResize(e)
                FitLastCol()
            End Sub

            Public Property ColAlignment(ByVal col As Integer) As HorizontalAlignment
                Get
                    Return Columns(col).TextAlign
                End Get
                Set(ByVal value As HorizontalAlignment)
                    Columns(col).TextAlign = value
                End Set
            End Property

            ' The row's cells separated by tabs, as the classic grid takes them.
            Public Sub AddItem(ByVal text As String)
                Dim cells() As String = text.Split(ControlChars.Tab)
                Dim item As New ListViewItem(cells(0))
                For c As Integer = 1 To Math.Max(Columns.Count, cells.Length) - 1
                    item.SubItems.Add(If(c < cells.Length, cells(c), ""))
                Next
                Items.Add(item)
            End Sub

            Default Public Property Item(ByVal row As Integer, ByVal col As Integer) As Object
                Get
                    If row = 0 Then Return Columns(col).Text
                    Dim cells As ListViewItem.ListViewSubItemCollection = Items(row - 1).SubItems
                    Return If(col < cells.Count, cells(col).Text, "")
                End Get
                Set(ByVal value As Object)
                    Dim text As String = If(value Is Nothing, "", value.ToString())
                    If row = 0 Then
                        Columns(col).Text = text
                        Exit Property
                    End If
                    Dim cells As ListViewItem.ListViewSubItemCollection = Items(row - 1).SubItems
                    Do While cells.Count <= col
                        cells.Add("")
                    Loop
                    cells(col).Text = text
                End Set
            End Property

            Public ReadOnly Property IsSelected(ByVal row As Integer) As Boolean
                Get
                    Return row >= 1 AndAlso row <= Items.Count AndAlso Items(row - 1).Selected
                End Get
            End Property

            ' List-box selection picks whole rows, several at once.
            Public Property SelectionMode As SelModeSettings
                Get
                    Return mSelectionMode
                End Get
                Set(ByVal value As SelModeSettings)
                    mSelectionMode = value
                    MultiSelect = (value = SelModeSettings.flexSelectionListBox)
                End Set
            End Property

            ' A one-pixel-wide image list of this height makes the rows at least that tall.
            Public Property RowHeightMin As Integer
                Get
                    Return mRowHeightMin
                End Get
                Set(ByVal value As Integer)
                    mRowHeightMin = value
                    SmallImageList = New ImageList With {.ImageSize = New Size(1, value)}
                End Set
            End Property

            Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            End Sub

            Public Sub EndInit() Implements ISupportInitialize.EndInit
            End Sub
        End Class

    End Namespace

End Namespace
