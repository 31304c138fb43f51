Imports System.Data.Odbc

''' <summary>
''' One ODBC connection (DRIVER={PostgreSQL Unicode};...). Execute reads all rows at once into a
''' FitsRS, so several record sets can stay open on the same connection.
''' </summary>
Public Class FitsConnection
    Private mCnt As OdbcConnection
    Private msCntStr As String = ""
    Public SQL As String = ""

    Public Sub New(Optional ByVal psCntStr As String = "")
        msCntStr = psCntStr
        If psCntStr <> "" Then Open()
    End Sub

    Public ReadOnly Property IsOpen As Boolean
        Get
            Return mCnt IsNot Nothing AndAlso mCnt.State = ConnectionState.Open
        End Get
    End Property

    ''' <summary>True when the connection is open; a failure is logged with the password masked.</summary>
    Public Function Open(Optional ByVal psCntStr As String = "", Optional ByVal piFlag As Integer = 0) As Boolean
        If psCntStr <> "" Then msCntStr = psCntStr
        If IsOpen Then Return True
        Try
            mCnt = New OdbcConnection(msCntStr)
            mCnt.Open()
        Catch ex As Exception
            WriteLog("DB open error:" & System.Text.RegularExpressions.Regex.Replace(msCntStr, "PWD=[^;]*", "PWD=***", System.Text.RegularExpressions.RegexOptions.IgnoreCase) & " " & ex.Message)
            mCnt = Nothing
        End Try
        Return IsOpen
    End Function

    ''' <summary>Runs psSQL, or SQL when it is empty. Errors reach the caller.</summary>
    Public Function Execute(Optional ByVal psSQL As String = "", Optional ByVal piFlag As Integer = 0) As FitsRS
        If psSQL = "" Then psSQL = SQL
        Return Query(psSQL)
    End Function

    ''' <summary>Runs SQL whose values are "?" parameters, in order.</summary>
    Public Function Query(ByVal psSQL As String, ByVal ParamArray pValues() As Object) As FitsRS
        Using lCmd As New OdbcCommand(psSQL, mCnt)
            For Each lValue In pValues
                lCmd.Parameters.AddWithValue("", lValue)
            Next
            Using lReader = lCmd.ExecuteReader()
                Return New FitsRS(lReader)
            End Using
        End Using
    End Function

    Public Function QuotDate(ByVal pvDate As Object) As String
        Return "'" & Format(CVDate(pvDate), "yyyy-MM-dd") & "'"
    End Function

    ''' <summary>A store setting: the xxcode row of code type PARAM, else the default.</summary>
    Public Function Param(ByVal psName As String, ByVal psDefault As String) As String
        Dim lrs As FitsRS = Query("select dscp from xxcode where codetype = 'PARAM' and code = ?", psName)
        If lrs.EOF OrElse lrs(0) Is Nothing Then Return psDefault
        Return lrs(0)
    End Function

    Public Function GetCodeDscp(ByVal psType As String, ByVal psCode As String, ByRef psDscp As String) As Boolean
        Dim lrs As FitsRS = Query("select dscp from xxcode where upper(codetype) = upper(?) and code = ?", psType, psCode)
        If lrs.EOF Then Return False
        psDscp = lrs(0) & ""
        Return True
    End Function
End Class

''' <summary>
''' The rows of one query, read at once. Fields are found by name without case, and a NULL comes
''' back as Nothing.
''' </summary>
Public Class FitsRS
    Private mNames As New List(Of String)
    Private mRows As New List(Of Object())
    Private miRow As Integer

    Friend Sub New(ByVal pReader As IDataReader)
        For i = 0 To pReader.FieldCount - 1
            mNames.Add(pReader.GetName(i))
        Next
        Do While pReader.Read()
            Dim lValues(pReader.FieldCount - 1) As Object
            pReader.GetValues(lValues)
            For i = 0 To lValues.Length - 1
                If TypeOf lValues(i) Is DBNull Then lValues(i) = Nothing
            Next
            mRows.Add(lValues)
        Loop
    End Sub

    Public ReadOnly Property EOF As Boolean
        Get
            Return miRow >= mRows.Count
        End Get
    End Property

    Friend ReadOnly Property FieldCount As Integer
        Get
            Return mNames.Count
        End Get
    End Property

    Public Sub MoveNext()
        miRow += 1
    End Sub

    Default Public ReadOnly Property Item(ByVal piIndex As Integer) As Object
        Get
            Return mRows(miRow)(piIndex)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal psName As String) As Object
        Get
            Dim liIndex As Integer = mNames.FindIndex(Function(n) String.Equals(n, psName, StringComparison.OrdinalIgnoreCase))
            If liIndex < 0 Then Throw New IndexOutOfRangeException(psName)
            Return mRows(miRow)(liIndex)
        End Get
    End Property

    Public Function GetData(ByVal psName As String) As Object
        Return Item(psName)
    End Function

    Public Function Field(ByVal psName As String) As Object
        Return Item(psName)
    End Function
End Class
