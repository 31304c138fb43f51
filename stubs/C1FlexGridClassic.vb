' Stand-in for ComponentOne's C1FlexGridClassic: the cells live in the grid's own row list and a
' DataGridView in virtual mode shows them, so a grid can be filled and read before any window exists.
Imports System.ComponentModel
Imports System.Globalization

Namespace C1.Win.C1FlexGrid
    ''' <summary>
    ''' C1FlexGrid's AggregateEnum also has Count, Average, Max, Min and others; only Sum exists in
    ''' this stub.
    ''' </summary>
    Public Enum AggregateEnum
        Sum
    End Enum
End Namespace

Namespace C1.Win.C1FlexGrid.Classic
    Public Enum AlignmentSettings
        flexAlignLeftCenter = 1
        flexAlignCenterCenter = 4
        flexAlignRightCenter = 7
        flexAlignGeneral = 9
    End Enum
    ''' <summary>
    ''' The library's flexSelectionByColumn (2) is absent from this stub.
    ''' </summary>
    Public Enum SelModeSettings
        flexSelectionFree = 0
        flexSelectionByRow = 1
        flexSelectionListBox = 3
    End Enum
    Public Enum SortSettings
        flexSortNone = 0
        flexSortGenericAscending = 1
        flexSortGenericDescending = 2
        flexSortNumericAscending = 3
        flexSortNumericDescending = 4
        flexSortStringAscending = 7
        flexSortStringDescending = 8
    End Enum
    ''' <summary>
    ''' The library has many more cell properties, such as fore color and font; only text and back
    ''' color exist here.
    ''' </summary>
    Public Enum CellPropertySettings
        flexcpText
        flexcpBackColor
    End Enum
    Public Enum ExplorerBarSettings
        flexExNone
        flexExSort
    End Enum
    Public Enum TabBehaviorSettings
        flexTabControls
        flexTabCells
    End Enum

    Public Class C1FlexGridClassic
        Inherits Control
        Implements ISupportInitialize

        ' One grid row: its cell values, optional cell back colors, RowData and list-box selection.
        Private Class GRow
            Public V As Object()
            Public Back As Color()
            Public Data As Object
            Public Sel As Boolean
            Public Sub New(ByVal n As Integer)
                ReDim V(n - 1)
            End Sub
        End Class
        Private Class GCol
            Public Width As Integer = 64
            Public Hidden As Boolean
            Public Align As AlignmentSettings = AlignmentSettings.flexAlignGeneral
            Public FixedAlign As AlignmentSettings = AlignmentSettings.flexAlignGeneral
        End Class

        Private ReadOnly mRows As New List(Of GRow)
        Private ReadOnly mCols As New List(Of GCol)
        Private mFixedRows As Integer = 1, mFixedCols As Integer
        Private mRow As Integer = -1, mCol As Integer = -1
        Private mSelMode As SelModeSettings
        Private mExtend As Boolean
        Private mSyncing As Boolean
        Private WithEvents G As New DataGridView

        ''' <summary>
        ''' ColumnInfo and StyleInfo are only stored here, whereas C1FlexGridClassic parses them
        ''' into column and style settings.
        ''' </summary>
        Public Property ColumnInfo As String
        Public Property StyleInfo As String
        ''' <summary>
        ''' These settings are only stored: unlike C1FlexGridClassic, the stub never sorts on header
        ''' clicks for flexExSort, draws no outline tree or node pictures, ignores GridColorFixed
        ''' and leaves Tab keys to the DataGridView.
        ''' </summary>
        Public Property ExplorerBar As ExplorerBarSettings
        Public Property GridColorFixed As Color
        Public Property NodeClosedPicture As Image
        Public Property NodeOpenPicture As Image
        Public Property OutlineCol As Integer
        Public Property TabBehavior As TabBehaviorSettings
        Public Property TreeColor As Color

        Public Sub New()
            With G
                .Dock = DockStyle.Fill
                .VirtualMode = True
                .ReadOnly = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .RowHeadersVisible = False
                .ColumnHeadersVisible = False
                .MultiSelect = False
                .BackgroundColor = SystemColors.Window
            End With
            Controls.Add(G)
            mRows.Add(New GRow(1))
            mCols.Add(New GCol)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Property Rows As Integer
            Get
                Return mRows.Count
            End Get
            Set(ByVal value As Integer)
                If mRows.Count > value Then mRows.RemoveRange(value, mRows.Count - value)
                Do While mRows.Count < value
                    mRows.Add(New GRow(mCols.Count))
                Loop
                SyncRows()
            End Set
        End Property

        Public Property Cols As Integer
            Get
                Return mCols.Count
            End Get
            Set(ByVal value As Integer)
                If mCols.Count > value Then mCols.RemoveRange(value, mCols.Count - value)
                Do While mCols.Count < value
                    mCols.Add(New GCol)
                Loop
                For Each rw In mRows
                    ReDim Preserve rw.V(value - 1)
                    If rw.Back IsNot Nothing Then ReDim Preserve rw.Back(value - 1)
                Next
                SyncCols()
            End Set
        End Property

        ' Setting more fixed rows than there are rows adds rows.
        Public Property FixedRows As Integer
            Get
                Return mFixedRows
            End Get
            Set(ByVal value As Integer)
                mFixedRows = value
                If mRows.Count < value Then Rows = value Else SyncRows()
            End Set
        End Property

        Public Property FixedCols As Integer
            Get
                Return mFixedCols
            End Get
            Set(ByVal value As Integer)
                mFixedCols = value
                SyncCols()
            End Set
        End Property

        ' Row and column numbers count the fixed rows and columns. An empty cell reads as Nothing.
        Default Public Property Item(ByVal row As Integer, ByVal col As Integer) As Object
            Get
                Return mRows(row).V(col)
            End Get
            Set(ByVal value As Object)
                mRows(row).V(col) = value
                G.Invalidate()
            End Set
        End Property

        Public Sub SetData(ByVal row As Integer, ByVal col As Integer, ByVal value As Object)
            Item(row, col) = value
        End Sub

        ' Appends a row filled from the tab-separated text. Items past the last column are dropped.
        Public Sub AddItem(ByVal item As String)
            Dim rw As New GRow(mCols.Count)
            Dim p = Split(item, vbTab)
            For c = 0 To Math.Min(p.Length, mCols.Count) - 1
                rw.V(c) = p(c)
            Next
            mRows.Add(rw)
            SyncRows()
        End Sub

        Public Sub RemoveItem(ByVal row As Integer)
            mRows.RemoveAt(row)
            If mRow >= mRows.Count Then mRow = mRows.Count - 1
            SyncRows()
        End Sub

        Public Property Row As Integer
            Get
                Return mRow
            End Get
            Set(ByVal value As Integer)
                ' Unlike the library, setting Row or Col only stores the number; the view's
                ' current cell neither moves nor scrolls into view.
                mRow = value
            End Set
        End Property

        Public Property Col As Integer
            Get
                Return mCol
            End Get
            Set(ByVal value As Integer)
                mCol = value
            End Set
        End Property

        Public Property RowData(ByVal row As Integer) As Object
            Get
                Return mRows(row).Data
            End Get
            Set(ByVal value As Object)
                mRows(row).Data = value
            End Set
        End Property

        Public Property ColAlignment(ByVal col As Integer) As AlignmentSettings
            Get
                Return mCols(col).Align
            End Get
            Set(ByVal value As AlignmentSettings)
                mCols(col).Align = value
                SyncCols()
            End Set
        End Property

        Public Property FixedAlignment(ByVal col As Integer) As AlignmentSettings
            Get
                Return mCols(col).FixedAlign
            End Get
            Set(ByVal value As AlignmentSettings)
                mCols(col).FixedAlign = value
                G.Invalidate()
            End Set
        End Property

        Public Property ColWidth(ByVal col As Integer) As Integer
            Get
                Return mCols(col).Width
            End Get
            Set(ByVal value As Integer)
                mCols(col).Width = value
                SyncCols()
            End Set
        End Property

        Public Property ColHidden(ByVal col As Integer) As Boolean
            Get
                Return mCols(col).Hidden
            End Get
            Set(ByVal value As Boolean)
                mCols(col).Hidden = value
                SyncCols()
            End Set
        End Property

        Public Property ExtendLastCol As Boolean
            Get
                Return mExtend
            End Get
            Set(ByVal value As Boolean)
                mExtend = value
                SyncCols()
            End Set
        End Property

        ' Sizes columns c1 to c2 to the widest text they hold.
        Public Shadows Sub AutoSize(ByVal c1 As Integer, ByVal c2 As Integer)
            For c = c1 To Math.Min(c2, mCols.Count - 1)
                Dim w = 20
                For Each rw In mRows
                    If rw.V(c) IsNot Nothing Then w = Math.Max(w, TextRenderer.MeasureText(Convert.ToString(rw.V(c)), Font).Width + 8)
                Next
                mCols(c).Width = w
            Next
            SyncCols()
        End Sub

        ' With flexSelectionListBox a click selects one row and a Ctrl+click toggles a row.
        Public Property SelectionMode As SelModeSettings
            Get
                Return mSelMode
            End Get
            Set(ByVal value As SelModeSettings)
                mSelMode = value
                G.SelectionMode = If(value = SelModeSettings.flexSelectionFree, DataGridViewSelectionMode.CellSelect, DataGridViewSelectionMode.FullRowSelect)
                G.Invalidate()
            End Set
        End Property

        Public Property IsSelected(ByVal row As Integer) As Boolean
            Get
                Return mRows(row).Sel
            End Get
            Set(ByVal value As Boolean)
                mRows(row).Sel = value
                G.Invalidate()
            End Set
        End Property

        ' Returns the first row from startRow whose cell in col matches text in full, or -1.
        Public Function FindRow(ByVal text As String, ByVal startRow As Integer, ByVal col As Integer, ByVal caseSensitive As Boolean) As Integer
            For r = Math.Max(startRow, 0) To mRows.Count - 1
                If String.Compare(Convert.ToString(mRows(r).V(col)), text, Not caseSensitive) = 0 Then Return r
            Next
            Return -1
        End Function

        ' Sorts the rows below the fixed rows by the current Col. Equal keys keep their order.
        ' The descending settings are the even ones.
        Public WriteOnly Property Sort As SortSettings
            Set(ByVal value As SortSettings)
                Dim n = mFixedRows, c = mCol
                If value = SortSettings.flexSortNone OrElse c < 0 OrElse n >= mRows.Count Then Return
                Dim cmp = Comparer(Of GRow).Create(Function(a, b) CompareCells(a.V(c), b.V(c), value))
                Dim body = mRows.Skip(n)
                Dim sorted = If(value Mod 2 = 0, body.OrderByDescending(Function(x) x, cmp), body.OrderBy(Function(x) x, cmp)).ToList()
                mRows.RemoveRange(n, sorted.Count)
                mRows.AddRange(sorted)
                G.Invalidate()
            End Set
        End Property

        ' Sums the numeric cells of the range. Empty and non-numeric cells are skipped.
        Public Function Aggregate(ByVal func As AggregateEnum, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer) As Double
            ' func is ignored, so every call sums, whereas the library computes the aggregate that
            ' func names.
            Dim s As Decimal, d As Decimal
            For r = Math.Min(r1, r2) To Math.Max(r1, r2)
                For c = Math.Min(c1, c2) To Math.Max(c1, c2)
                    If ToNum(mRows(r).V(c), d) Then s += d
                Next
            Next
            Return CDbl(s)
        End Function

        Public WriteOnly Property Cell(ByVal setting As CellPropertySettings, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer) As Object
            Set(ByVal value As Object)
                For r = r1 To r2
                    Dim rw = mRows(r)
                    If rw.Back Is Nothing Then ReDim rw.Back(mCols.Count - 1)
                    For c = c1 To c2
                        If setting = CellPropertySettings.flexcpText Then rw.V(c) = value Else rw.Back(c) = CType(value, Color)
                    Next
                Next
                G.Invalidate()
            End Set
        End Property

        Private Shared Function ToNum(ByVal v As Object, ByRef d As Decimal) As Boolean
            Return Decimal.TryParse(Convert.ToString(v, CultureInfo.CurrentCulture), NumberStyles.Any, CultureInfo.CurrentCulture, d)
        End Function

        Private Shared Function CompareCells(ByVal a As Object, ByVal b As Object, ByVal how As SortSettings) As Integer
            Dim x, y As Decimal
            Dim nx = ToNum(a, x), ny = ToNum(b, y)
            If how = SortSettings.flexSortNumericAscending OrElse how = SortSettings.flexSortNumericDescending Then
                Return If(nx, x, Decimal.MinValue).CompareTo(If(ny, y, Decimal.MinValue))
            End If
            If how <= SortSettings.flexSortGenericDescending AndAlso nx AndAlso ny Then Return x.CompareTo(y)
            Return String.Compare(Convert.ToString(a), Convert.ToString(b), StringComparison.CurrentCulture)
        End Function

        Private Shared Function ToAlign(ByVal a As AlignmentSettings) As DataGridViewContentAlignment
            Select Case a
                Case AlignmentSettings.flexAlignLeftCenter : Return DataGridViewContentAlignment.MiddleLeft
                Case AlignmentSettings.flexAlignCenterCenter : Return DataGridViewContentAlignment.MiddleCenter
                Case AlignmentSettings.flexAlignRightCenter : Return DataGridViewContentAlignment.MiddleRight
            End Select
            Return DataGridViewContentAlignment.NotSet
        End Function

        ' The view is brought in line with the model only while a window exists, and when it is made.
        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            SyncCols()
        End Sub

        Private Sub SyncCols()
            If Not IsHandleCreated Then Return
            mSyncing = True
            G.ColumnCount = mCols.Count
            Dim last = mCols.FindLastIndex(Function(x) Not x.Hidden)
            For c = 0 To mCols.Count - 1
                Dim dc = G.Columns(c), ci = mCols(c)
                dc.SortMode = DataGridViewColumnSortMode.NotSortable
                dc.Width = Math.Max(ci.Width, 5)
                dc.Visible = Not ci.Hidden
                dc.Frozen = c < mFixedCols
                dc.DefaultCellStyle.Alignment = ToAlign(ci.Align)
                dc.AutoSizeMode = If(mExtend AndAlso c = last, DataGridViewAutoSizeColumnMode.Fill, DataGridViewAutoSizeColumnMode.None)
            Next
            mSyncing = False
            SyncRows()
        End Sub

        Private Sub SyncRows()
            If Not IsHandleCreated OrElse G.ColumnCount = 0 Then Return
            mSyncing = True
            G.RowCount = mRows.Count
            For r = 0 To Math.Min(mFixedRows, mRows.Count) - 1
                G.Rows(r).Frozen = True
            Next
            mSyncing = False
            G.Invalidate()
        End Sub

        Private Sub G_CellValueNeeded(ByVal sender As Object, ByVal e As DataGridViewCellValueEventArgs) Handles G.CellValueNeeded
            If e.RowIndex < mRows.Count AndAlso e.ColumnIndex < mCols.Count Then e.Value = mRows(e.RowIndex).V(e.ColumnIndex)
        End Sub

        ' Fixed cells are grey, Cell back colors and list-box selection are painted from the model.
        Private Sub G_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles G.CellFormatting
            If e.RowIndex < 0 OrElse e.RowIndex >= mRows.Count OrElse e.ColumnIndex >= mCols.Count Then Return
            Dim rw = mRows(e.RowIndex), s = e.CellStyle
            If e.RowIndex < mFixedRows OrElse e.ColumnIndex < mFixedCols Then s.BackColor = SystemColors.Control
            If e.RowIndex < mFixedRows AndAlso mCols(e.ColumnIndex).FixedAlign <> AlignmentSettings.flexAlignGeneral Then s.Alignment = ToAlign(mCols(e.ColumnIndex).FixedAlign)
            If rw.Back IsNot Nothing AndAlso Not rw.Back(e.ColumnIndex).IsEmpty Then s.BackColor = rw.Back(e.ColumnIndex)
            If rw.Sel Then
                s.BackColor = SystemColors.Highlight
                s.ForeColor = SystemColors.HighlightText
            End If
            If mSelMode = SelModeSettings.flexSelectionListBox Then
                s.SelectionBackColor = s.BackColor
                s.SelectionForeColor = s.ForeColor
            End If
        End Sub

        Private Sub G_CellMouseDown(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles G.CellMouseDown
            If mSelMode <> SelModeSettings.flexSelectionListBox OrElse e.RowIndex < mFixedRows OrElse e.RowIndex >= mRows.Count Then Return
            Dim rw = mRows(e.RowIndex)
            If (ModifierKeys And Keys.Control) = Keys.Control Then
                rw.Sel = Not rw.Sel
            Else
                For Each x In mRows
                    x.Sel = False
                Next
                rw.Sel = True
            End If
            G.Invalidate()
        End Sub

        Private Sub G_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles G.CurrentCellChanged
            If mSyncing OrElse G.CurrentCell Is Nothing Then Return
            mRow = G.CurrentCell.RowIndex
            mCol = G.CurrentCell.ColumnIndex
        End Sub

        Private Sub G_Click(ByVal sender As Object, ByVal e As EventArgs) Handles G.Click
            OnClick(e)
        End Sub
        Private Sub G_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles G.DoubleClick
            OnDoubleClick(e)
        End Sub
        Private Sub G_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles G.KeyDown
            OnKeyDown(e)
        End Sub
    End Class
End Namespace
