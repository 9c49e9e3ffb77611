Imports Npgsql

''' <summary>
''' A PostgreSQL connection. Execute raises on an SQL error, so each caller's On Error handler
''' sees it.
''' </summary>
Public Class FitsConnection
    Implements IConnection

    Public SQL As String = ""
    Private msCntStr As String
    Private moCnx As NpgsqlConnection
    Private moTrans As NpgsqlTransaction

    Public Sub New(ByVal psCntStr As String)
        msCntStr = psCntStr
    End Sub

    Public Function Open(Optional ByVal psCntStr As String = "", Optional ByVal piTimeout As Integer = 0) As Boolean
        On Error GoTo ErrorHandler
        If psCntStr <> "" Then msCntStr = psCntStr
        Close()
        moCnx = New NpgsqlConnection(msCntStr)
        moCnx.Open()
        Return True
ErrorHandler:
        ErrorSave("FitsConnection_Open", Err.Description)
        Return False
    End Function

    Public Sub Close()
        If moCnx IsNot Nothing Then moCnx.Close()
        moCnx = Nothing
        moTrans = Nothing
    End Sub

    ''' <summary>
    ''' Starts a transaction: what runs next on this connection is kept by CommitTrans, or undone
    ''' by RollbackTrans (which does nothing when none is open).
    ''' </summary>
    Public Sub BeginTrans()
        If moCnx Is Nothing Then Open()
        moTrans = moCnx.BeginTransaction()
    End Sub

    Public Sub CommitTrans()
        Dim loTrans As NpgsqlTransaction = moTrans
        moTrans = Nothing
        If loTrans IsNot Nothing Then loTrans.Commit()
    End Sub

    Public Sub RollbackTrans()
        Dim loTrans As NpgsqlTransaction = moTrans
        moTrans = Nothing
        If loTrans IsNot Nothing Then loTrans.Rollback()
    End Sub

    ''' <summary>True while a transaction that BeginTrans started is open.</summary>
    Public ReadOnly Property InTrans As Boolean
        Get
            Return moTrans IsNot Nothing
        End Get
    End Property

    ''' <summary>Runs psSQL (SQL when empty); a query's rows come back, others give piRecAffected.</summary>
    Public Function Execute(Optional ByVal psSQL As String = "", Optional ByRef piRecAffected As Integer = 0) As FitsRS
        Return ExecuteParams(IIf(psSQL = "", SQL, psSQL), piRecAffected)
    End Function

    Private Function IConnection_Execute(Optional ByVal psSQL As String = "", Optional ByRef piRecAffected As Integer = 0) As IRecordSetBase Implements IConnection.Execute
        Return Execute(psSQL, piRecAffected)
    End Function

    ''' <summary>
    ''' Runs psSQL with its values as parameters @p0, @p1, ...; strings go with no type, so the
    ''' server takes them as the column's type, and Nothing or "" is NULL.
    ''' </summary>
    Public Function ExecuteParams(ByVal psSQL As String, ByRef piRecAffected As Integer, ByVal ParamArray paValues() As Object) As FitsRS
        Dim liI As Integer
        Dim loTable As New DataTable
        If moCnx Is Nothing Then Open()
        Using loCmd As New NpgsqlCommand(psSQL, moCnx)
            For liI = 0 To UBound(paValues)
                If paValues(liI) Is Nothing OrElse IsDBNull(paValues(liI)) OrElse CStr(paValues(liI)) = "" Then
                    loCmd.Parameters.Add(New NpgsqlParameter("p" & liI, NpgsqlTypes.NpgsqlDbType.Unknown) With {.Value = DBNull.Value})
                Else
                    loCmd.Parameters.Add(New NpgsqlParameter("p" & liI, NpgsqlTypes.NpgsqlDbType.Unknown) With {.Value = CStr(paValues(liI))})
                End If
            Next
            Using loReader As NpgsqlDataReader = loCmd.ExecuteReader()
                loTable.Load(loReader)
                piRecAffected = loReader.RecordsAffected
            End Using
        End Using
        Return New FitsRS(loTable)
    End Function

    Public Function QuotDate(ByVal pvDate As Object) As String
        Return FitsDB.QuotDate(pvDate, "")
    End Function

    ''' <summary>The value of a row of the store's parameter table; False when there is none.</summary>
    Public Function GetParamValue(ByVal psName As String, ByRef pvValue As Object) As Boolean
        On Error GoTo ErrorHandler
        Dim loRs As FitsRS = ExecuteParams("SELECT ParamValue FROM SysParam WHERE upper(ParamName) = upper(@p0)", 0, psName)
        If loRs.EOF Then Return False
        pvValue = loRs(0)
        Return True
ErrorHandler:
        ErrorSave("FitsConnection_GetParamValue", psName)
        Return False
    End Function

    Public Function SetParamValue(ByVal psName As String, ByVal pvValue As Object) As Boolean
        On Error GoTo ErrorHandler
        Dim liCnt As Integer
        ExecuteParams("UPDATE SysParam SET ParamValue = @p1 WHERE upper(ParamName) = upper(@p0)", liCnt, psName, CStr(pvValue))
        If liCnt = 0 Then ExecuteParams("INSERT INTO SysParam (ParamName, ParamValue) VALUES (@p0, @p1)", liCnt, psName, CStr(pvValue))
        Return True
ErrorHandler:
        ErrorSave("FitsConnection_SetParamValue", psName)
        Return False
    End Function
End Class

''' <summary>The head-office database.</summary>
Public Class RMDB
    Inherits FitsConnection

    Public Sub New(ByVal psCntStr As String)
        MyBase.New(psCntStr)
    End Sub
End Class
