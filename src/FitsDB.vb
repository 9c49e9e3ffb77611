''' <summary>
''' The store database connection, the globals the forms read, and the helpers that work on the
''' database.
''' </summary>
Public Module FitsDB
    Public goFC As FitsConnection
    ''' <summary>The connection LoadText2DB is handed.</summary>
    Public gCnt As FitsConnection
    Public vSQL As String = ""
    Public vRecAffected As Integer

    Public gStoreID As String = ""
    Public gUserID As String = ""
    Public gOPDate As String = ""
    Public gCalendar As String = "yyyy/MM/dd"
    Public gAmtFmt As String = "#,##0"
    Public gvCustApp As String = ""
    Public gDBDscp As String = "PG_SQL"
    ''' <summary>The database's "now" in SQL.</summary>
    Public gGetDate As String = "now()"
    Public gLOGFile As String = ""
    Public gERRFile As String = ""
    Public gIDMENUCNTSTR As String = ""

    Public Function QuotStr(ByVal psText As Object, Optional ByVal pbNullIfEmpty As Boolean = False) As String
        If pbNullIfEmpty And "" & psText = "" Then Return "NULL"
        Return "'" & Replace("" & psText, "'", "''") & "'"
    End Function

    ''' <summary>
    ''' A table or column name that a file gives, as a quoted SQL name: lower case, as PostgreSQL
    ''' keeps unquoted names.
    ''' </summary>
    Public Function QuotName(ByVal psName As String) As String
        Return """" & Replace(LCase(Trim(psName)), """", """""") & """"
    End Function

    ''' <summary>
    ''' The value that a field written as SQL stands for, to be passed as a parameter: NULL is
    ''' Nothing, 'text' is the text inside the quotes, anything else is as written.
    ''' </summary>
    Public Function SQLValue(ByVal psField As String) As String
        Dim lsField As String = Trim("" & psField)
        If UCase(lsField) = "NULL" Then Return Nothing
        If Len(lsField) >= 2 And LeftFS(lsField, 1) = "'" And RightFS(lsField, 1) = "'" Then
            Return Replace(Mid(lsField, 2, Len(lsField) - 2), "''", "'")
        End If
        Return lsField
    End Function

    Public Function QuotDate(ByVal pvDate As Object, Optional ByVal psFormat As String = "") As String
        If Not IsDate(pvDate) Then Return "NULL"
        If psFormat = "" Then psFormat = "yyyy/MM/dd HH:mm:ss"
        Return "'" & Format(CDate(pvDate), psFormat) & "'"
    End Function

    Public Function GetParamValue(ByVal psName As String, ByRef pvValue As Object, Optional ByVal poCnx As FitsConnection = Nothing) As Boolean
        If poCnx Is Nothing Then poCnx = goFC
        Return poCnx.GetParamValue(psName, pvValue)
    End Function

    Public Function SetParamValue(ByVal psName As String, ByVal pvValue As Object, Optional ByVal poCnx As FitsConnection = Nothing) As Boolean
        If poCnx Is Nothing Then poCnx = goFC
        Return poCnx.SetParamValue(psName, pvValue)
    End Function

    ''' <summary>An application-log record.</summary>
    Public Sub WriteAPLog(ByVal psApp As String, ByVal psFunc As String, ByVal psMsg As String, Optional ByVal poCnx As FitsConnection = Nothing)
        On Error GoTo ErrorHandler
        If poCnx Is Nothing Then poCnx = goFC
        poCnx.ExecuteParams("INSERT INTO APLog (AppName, FuncName, Msg) VALUES (@p0, @p1, @p2)", 0, psApp, psFunc, psMsg)
        Exit Sub
ErrorHandler:
        ErrorSave("WriteAPLog", psMsg)
    End Sub

    ''' <summary>The fields of one line, split on commas outside quotes and unquoted.</summary>
    Private Function SplitCSV(ByVal psLine As String) As List(Of String)
        Dim loFields As New List(Of String)
        Dim lsField As String = "", lsQuote As String = ""
        Dim liI As Integer
        Dim lsChr As String

        For liI = 1 To Len(psLine)
            lsChr = Mid(psLine, liI, 1)
            If lsQuote <> "" Then
                If lsChr = lsQuote Then lsQuote = ""
            ElseIf lsChr = "'" Or lsChr = """" Then
                lsQuote = lsChr
            ElseIf lsChr = "," Then
                loFields.Add(UnQuot(lsField)) : lsField = "" : Continue For
            End If
            lsField = lsField & lsChr
        Next
        loFields.Add(UnQuot(lsField))
        Return loFields
    End Function

    ''' <summary>
    ''' Loads a text file whose first line names the columns into psTable, one row a line; an
    ''' empty value is NULL. piSuccess and piFailure count the rows loaded and refused.
    ''' </summary>
    Public Function LoadText2DB(ByVal psFile As String, ByVal psTable As String, ByVal poCnx As FitsConnection, ByRef piSuccess As Integer, ByRef piFailure As Integer) As Boolean
        On Error GoTo ErrorHandler
        Dim loFields As List(Of String)
        Dim lsSQL As String, lsLine As String
        Dim liI As Integer

        LoadText2DB = False
        piSuccess = 0 : piFailure = 0
        If poCnx Is Nothing Then poCnx = goFC
        Using loReader As New IO.StreamReader(psFile, System.Text.Encoding.Default)
            loFields = SplitCSV(loReader.ReadLine)
            lsSQL = "INSERT INTO " & psTable & " (" & Join(loFields.ConvertAll(AddressOf QuotName).ToArray, ",") & ") VALUES ("
            For liI = 0 To loFields.Count - 1
                lsSQL = lsSQL & IIf(liI > 0, ",", "") & "@p" & liI
            Next
            lsSQL = lsSQL & ")"
            Do While Not loReader.EndOfStream
                lsLine = loReader.ReadLine
                If Trim(lsLine) = "" Then Continue Do
                If InsertLine(poCnx, lsSQL, loFields.Count, lsLine) Then piSuccess += 1 Else piFailure += 1
            Loop
        End Using
        LoadText2DB = True
        Exit Function
ErrorHandler:
        ErrorSave("LoadText2DB", psFile)
    End Function

    Private Function InsertLine(ByVal poCnx As FitsConnection, ByVal psSQL As String, ByVal piFields As Integer, ByVal psLine As String) As Boolean
        On Error GoTo ErrorHandler
        Dim loValues As List(Of String) = SplitCSV(psLine)
        ' In a transaction a refused line is undone alone, and the lines after it still load.
        If poCnx.InTrans Then poCnx.Execute("SAVEPOINT InsertLine")
        If loValues.Count <> piFields Then Err.Raise(9, , "field count")
        poCnx.ExecuteParams(psSQL, 0, loValues.ToArray)
        If poCnx.InTrans Then poCnx.Execute("RELEASE SAVEPOINT InsertLine")
        Return True
ErrorHandler:
        ErrorSave("LoadText2DB", psLine)
        If poCnx.InTrans Then poCnx.Execute("ROLLBACK TO SAVEPOINT InsertLine; RELEASE SAVEPOINT InsertLine")
        Return False
    End Function

    ''' <summary>
    ''' Loads the store's XX settings file: after its header line of column names, each line is an
    ''' xxCode row replacing the row of the same CodeType and Code.
    ''' </summary>
    Public Function LoadStoreXXFile(ByVal psFile As String) As Boolean
        On Error GoTo ErrorHandler
        Dim loFields As List(Of String) = Nothing, loValues As List(Of String)
        Dim lsLine As String, lsSQL As String = ""
        Dim liI As Integer

        LoadStoreXXFile = False
        Using loReader As New IO.StreamReader(psFile, System.Text.Encoding.Default)
            Do While Not loReader.EndOfStream
                lsLine = loReader.ReadLine
                If Trim(lsLine) = "" Or LeftFS(lsLine, 8) = "FILEDATE" Or LeftFS(lsLine, 8) = "TABLECSV" Then Continue Do
                If loFields Is Nothing Then
                    loFields = SplitCSV(UCase(lsLine))
                    lsSQL = "INSERT INTO xxCode (" & Join(loFields.ConvertAll(AddressOf QuotName).ToArray, ",") & ") VALUES ("
                    For liI = 0 To loFields.Count - 1
                        lsSQL = lsSQL & IIf(liI > 0, ",", "") & "@p" & liI
                    Next
                    lsSQL = lsSQL & ")"
                    Continue Do
                End If
                loValues = SplitCSV(lsLine)
                goFC.ExecuteParams("DELETE FROM xxCode WHERE CodeType = @p0 AND Code = @p1", 0, loValues(loFields.IndexOf("CODETYPE")), loValues(loFields.IndexOf("CODE")))
                goFC.ExecuteParams(lsSQL, 0, loValues.ToArray)
            Loop
        End Using
        WriteAPLog(App.EXEName, "StoreXX", psFile)
        LoadStoreXXFile = True
        Exit Function
ErrorHandler:
        ErrorSave("LoadStoreXXFile", psFile)
    End Function
End Module
