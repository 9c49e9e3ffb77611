''' <summary>
''' The rows of one query, held in memory. Values come back as strings: NULL as "", dates as
''' yyyy/MM/dd (with the time when it is not midnight), numbers without trailing zeros.
''' </summary>
Public Class FitsRS
    Implements IRecordSetBase

    ''' <summary>
    ''' The rows ExecuteParams loaded in full; miPos is the current row index and equals Rows.Count
    ''' at EOF.
    ''' </summary>
    Private moTable As DataTable
    Private miPos As Integer

    Public Sub New(ByVal poTable As DataTable)
        moTable = poTable
        miPos = 0
    End Sub

    Default Public ReadOnly Property Item(ByVal FieldName As String) As String Implements IRecordSetBase.Item
        Get
            ' An unknown name gives -1 and the integer indexer then raises, which the PO_H and
            ' PO_I constructors absorb with On Error Resume Next.
            Return Item(IndexOf(FieldName))
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As String Implements IRecordSetBase.Item
        Get
            ' Reading at EOF raises, because miPos is past the last row.
            Dim lvValue As Object = moTable.Rows(miPos)(Index)
            If IsDBNull(lvValue) Then Return ""
            If TypeOf lvValue Is Date Then
                If CDate(lvValue).TimeOfDay.Ticks = 0 Then Return Format(lvValue, "yyyy/MM/dd")
                Return Format(lvValue, "yyyy/MM/dd HH:mm:ss")
            End If
            ' For example, 12.500 gives "12.5" and 3.000 gives "3", with at most 12 decimals; the
            ' invariant culture keeps "." as the decimal point on any locale.
            If TypeOf lvValue Is Decimal Then Return CDec(lvValue).ToString("0.############", Globalization.CultureInfo.InvariantCulture)
            ' Other types go through CStr under the current culture, so a Boolean gives "True" or
            ' "False".
            Return CStr(lvValue)
        End Get
    End Property

    Public ReadOnly Property EOF As Boolean Implements IRecordSetBase.EOF
        Get
            Return miPos >= moTable.Rows.Count
        End Get
    End Property

    Public Function MoveNext() As Boolean Implements IRecordSetBase.MoveNext
        ' Stopping at Rows.Count keeps EOF true however often MoveNext is called at the end.
        If miPos < moTable.Rows.Count Then miPos += 1
        Return Not EOF
    End Function

    Public Function MovePrevious() As Boolean Implements IRecordSetBase.MovePrevious
        ' From EOF this lands on the last row; on an empty table it stays at 0 and returns False.
        If miPos > 0 Then miPos -= 1
        Return Not EOF
    End Function

    Public Function MoveLast() As Boolean Implements IRecordSetBase.MoveLast
        ' Max with 0 puts an empty table at 0, which is EOF, so the call returns False.
        miPos = Math.Max(moTable.Rows.Count - 1, 0)
        Return Not EOF
    End Function

    Public Function MoveFirst() As Boolean Implements IRecordSetBase.MoveFirst
        miPos = 0
        Return Not EOF
    End Function

    Public ReadOnly Property FieldCount As Integer Implements IRecordSetBase.FieldCount
        Get
            Return moTable.Columns.Count
        End Get
    End Property

    Public ReadOnly Property DataType(ByVal Index As Integer) As FitsDataType Implements IRecordSetBase.DataType
        Get
            ' Boolean counts as Text and Object as Unknown, so WriteToLine quotes both; every
            ' other type, such as integers, decimals and doubles, is Numeric and written bare.
            Select Case Type.GetTypeCode(moTable.Columns(Index).DataType)
                Case TypeCode.String, TypeCode.Char, TypeCode.Boolean
                    Return FitsDataType.Text
                Case TypeCode.DateTime
                    Return FitsDataType.DateTime
                Case TypeCode.Object, TypeCode.DBNull, TypeCode.Empty
                    Return FitsDataType.Unknown
                Case Else
                    Return FitsDataType.Numeric
            End Select
        End Get
    End Property

    ''' <summary>The field's position, its name matched without regard to case; -1 when absent.</summary>
    Public ReadOnly Property IndexOf(ByVal psFieldName As String) As Integer Implements IRecordSetBase.IndexOf
        Get
            Dim liI As Integer
            For liI = 0 To moTable.Columns.Count - 1
                ' The comparison ignores case, and when two columns share a name the first one
                ' wins.
                If String.Compare(moTable.Columns(liI).ColumnName, psFieldName, True) = 0 Then Return liI
            Next
            Return -1
        End Get
    End Property

    ''' <summary>True when the query gave no rows.</summary>
    Public ReadOnly Property IsNull As Boolean Implements IRecordSetBase.IsNull
        Get
            ' This depends only on the row count, so it stays False after moving past the last
            ' row.
            Return moTable.Rows.Count = 0
        End Get
    End Property

    Public Function WriteToFile(ByVal psFileName As String, Optional ByVal psTableName As String = "", Optional ByVal pbAppend As Boolean = False, Optional ByVal pbQuot As Boolean = True, Optional ByVal psSeparator As String = ",") As Boolean Implements IRecordSetBase.WriteToFile
        ' This uses the platform default encoding, the same one LoadText2DB and LoadStoreXXFile
        ' read with.
        Return WriteToFile(psFileName, System.Text.Encoding.Default, psTableName, pbAppend, pbQuot, psSeparator)
    End Function

    ''' <summary>
    ''' A header line of the field names (after a TABLECSV line when a table name is given), then
    ''' every row from the first.
    ''' </summary>
    Public Function WriteToFile(ByVal psFileName As String, ByVal pEncoding As System.Text.Encoding, Optional ByVal psTableName As String = "", Optional ByVal pbAppend As Boolean = False, Optional ByVal pbQuot As Boolean = True, Optional ByVal psSeparator As String = ",") As Boolean Implements IRecordSetBase.WriteToFile
        On Error GoTo ErrorHandler
        Dim liI As Integer
        Dim lsHeader As String = ""

        WriteToFile = False
        For liI = 0 To FieldCount - 1
            If liI > 0 Then lsHeader = lsHeader & psSeparator
            lsHeader = lsHeader & moTable.Columns(liI).ColumnName
        Next
        Using loWriter As New System.IO.StreamWriter(psFileName, pbAppend, pEncoding)
            ' LoadStoreXXFile skips lines that begin with TABLECSV, so a file written with a table
            ' name still loads.
            If psTableName <> "" Then loWriter.WriteLine("TABLECSV," & psTableName)
            loWriter.WriteLine(lsHeader)
            ' Writing leaves the cursor at EOF, so a caller that reads on must call MoveFirst.
            MoveFirst()
            Do While Not EOF
                loWriter.WriteLine(WriteToLine(pbQuot, psSeparator))
                MoveNext()
            Loop
        End Using
        WriteToFile = True
        Exit Function
ErrorHandler:
        ErrorSave("FitsRS_WriteToFile", psFileName)
    End Function

    ''' <summary>The current row as one line, text values quoted when pbQuot is set.</summary>
    Public Function WriteToLine(Optional ByVal pbQuot As Boolean = True, Optional ByVal psSeparator As String = ",") As String Implements IRecordSetBase.WriteToLine
        Dim liI As Integer
        Dim lsLine As String = ""

        For liI = 0 To FieldCount - 1
            If liI > 0 Then lsLine = lsLine & psSeparator
            ' QuotStr doubles inner single quotes, so O'Neil becomes 'O''Neil', and a NULL text
            ' value becomes ''. A NULL number is written as an empty field.
            If pbQuot And DataType(liI) <> FitsDataType.Numeric Then
                lsLine = lsLine & QuotStr(Item(liI), False)
            Else
                lsLine = lsLine & Item(liI)
            End If
        Next
        Return lsLine
    End Function

    Public Function WriteToCSV(ByVal psFileName As String, Optional ByVal psTableName As String = "", Optional ByVal pbAppend As Boolean = False) As Boolean Implements IRecordSetBase.WriteToCSV
        ' Always quotes text values and separates fields with commas.
        Return WriteToFile(psFileName, psTableName, pbAppend)
    End Function
End Class
