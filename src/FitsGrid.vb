Imports System.IO
Imports C1.Win.C1FlexGrid.Classic
Imports NPOI.HSSF.UserModel

''' <summary>
''' A report grid and its .xls export: every cell is written to the sheet, numbers as numbers.
''' </summary>
Public Class FitsGrid
    ''' <summary>
    ''' The C1FlexGrid that SaveToExcel reads cell by cell, through mGrid(r, c), and that LastCol
    ''' measures.
    ''' </summary>
    Private mGrid As C1FlexGridClassic
    ''' <summary>
    ''' Column names keyed by column index; only columns that were set have an entry, and the
    ''' property returns "" for any other index.
    ''' </summary>
    Private mColumnNames As New Dictionary(Of Integer, String)

    Public Sub New(ByVal pGrid As C1FlexGridClassic)
        mGrid = pGrid
    End Sub

    ''' <summary>
    ''' Index of the rightmost column; a grid with no columns gives -1.
    ''' </summary>
    Public ReadOnly Property LastCol As Integer
        Get
            Return mGrid.Cols - 1
        End Get
    End Property

    Public Property ColumnName(ByVal piCol As Integer) As String
        Get
            Return If(mColumnNames.ContainsKey(piCol), mColumnNames(piCol), "")
        End Get
        Set(ByVal value As String)
            mColumnNames(piCol) = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the grid to an .xls workbook with one sheet named psSheet, or "Sheet1" when psSheet
    ''' is empty, and sheet row and column indexes that match the grid's exactly.
    ''' </summary>
    Public Sub SaveToExcel(ByVal psFile As String, ByVal psSheet As String)
        Dim lBook As New HSSFWorkbook
        Dim lSheet = lBook.CreateSheet(If(psSheet = "", "Sheet1", psSheet))
        For r = 0 To mGrid.Rows - 1
            Dim lRow = lSheet.CreateRow(r)
            For c = 0 To mGrid.Cols - 1
                Dim lValue As Object = mGrid(r, c)
                ' Empty cells get no sheet cell at all, though their row is still created.
                If lValue Is Nothing OrElse lValue.ToString = "" Then Continue For
                ' Dates go out as their text, not as spreadsheet dates; only values IsNumeric
                ' accepts that are neither String nor Date become numeric cells.
                If TypeOf lValue Is String OrElse TypeOf lValue Is Date OrElse Not IsNumeric(lValue) Then
                    lRow.CreateCell(c).SetCellValue(lValue.ToString)
                Else
                    lRow.CreateCell(c).SetCellValue(CDbl(lValue))
                End If
            Next
        Next
        ' FileMode.Create overwrites any file already at psFile.
        Using lStream As New FileStream(psFile, FileMode.Create)
            lBook.Write(lStream)
        End Using
    End Sub
End Class

Public Class GridFunc
    ''' <summary>
    ''' One column per "|" item, in one fixed header row; a leading ^ &lt; or &gt; sets the
    ''' column's alignment (center, left, right).
    ''' </summary>
    Public Shared Sub FGSetHeader(ByVal pGrid As C1FlexGridClassic, ByVal psHead As String)
        ' For example "^Name|>Amt" gives two columns: column 0 centered with the header text
        ' "Name", and column 1 right-aligned with "Amt".
        Dim lItems() As String = psHead.Split("|"c)
        pGrid.Cols = lItems.Length
        ' The grid needs at least one row so that FixedRows = 1 has a header row to fix.
        If pGrid.Rows < 1 Then pGrid.Rows = 1
        pGrid.FixedRows = 1
        For i = 0 To lItems.Length - 1
            Dim lsItem As String = lItems(i)
            ' Items with no prefix leave the column's alignment as it already was.
            Select Case LeftFS(lsItem, 1)
                Case "^" : pGrid.ColAlignment(i) = AlignmentSettings.flexAlignCenterCenter
                Case "<" : pGrid.ColAlignment(i) = AlignmentSettings.flexAlignLeftCenter
                Case ">" : pGrid.ColAlignment(i) = AlignmentSettings.flexAlignRightCenter
            End Select
            ' LeftFS of an empty item is "", and "^<>".Contains("") is True, so the lsItem <> ""
            ' test keeps Substring(1) from running on an empty item.
            If "^<>".Contains(LeftFS(lsItem, 1)) AndAlso lsItem <> "" Then lsItem = lsItem.Substring(1)
            pGrid(0, i) = lsItem
        Next
    End Sub

    ''' <summary>Appends one row per record of psSQL, read from goFC, fields in column order.</summary>
    Public Shared Sub FGLoad(ByVal pGrid As C1FlexGridClassic, ByVal psSQL As String)
        ' The query runs on the shared goFC connection, which must be open. New rows go after any
        ' rows the grid already holds.
        Dim lrs As FitsRS = goFC.Execute(psSQL, 0)
        Do Until lrs.EOF
            pGrid.Rows = pGrid.Rows + 1
            ' Only as many fields as there are columns are copied; extra fields are dropped, and
            ' extra columns stay empty.
            For i = 0 To Math.Min(pGrid.Cols, lrs.FieldCount) - 1
                pGrid(pGrid.Rows - 1, i) = lrs(i)
            Next
            lrs.MoveNext()
        Loop
    End Sub
End Class
