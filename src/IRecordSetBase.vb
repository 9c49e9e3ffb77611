''' <summary>
''' Contract for a cursor over query rows, where every field value is read as a string, by name or
''' by position. EOF and the Move methods step through the rows, while FieldCount, DataType and
''' IndexOf describe the columns. The Write methods export the rows as delimited text.
''' </summary>
Public Interface IRecordSetBase
    ReadOnly Property Item(ByVal FieldName As String) As String
    ReadOnly Property Item(ByVal Index As Integer) As String
    ReadOnly Property EOF As Boolean
    Function MoveNext() As Boolean
    Function MovePrevious() As Boolean
    Function MoveLast() As Boolean
    Function MoveFirst() As Boolean
    ReadOnly Property FieldCount() As Integer
    ReadOnly Property DataType(ByVal Index As Integer) As FitsDataType
    ReadOnly Property IndexOf(ByVal psFieldName As String) As Integer
    ReadOnly Property IsNull() As Boolean
    Function WriteToFile(ByVal psFileName As String, Optional ByVal psTableName As String = "", Optional ByVal pbAppend As Boolean = False, Optional ByVal pbQuot As Boolean = True, Optional ByVal psSeparator As String = ",") As Boolean
    ''' <summary>
    ''' Same as the overload above, except that the caller picks the text encoding used for the
    ''' file.
    ''' </summary>
    Function WriteToFile(ByVal psFileName As String, ByVal pEncoding As System.Text.Encoding, Optional ByVal psTableName As String = "", Optional ByVal pbAppend As Boolean = False, Optional ByVal pbQuot As Boolean = True, Optional ByVal psSeparator As String = ",") As Boolean
    Function WriteToLine(Optional ByVal pbQuot As Boolean = True, Optional ByVal psSeparator As String = ",") As String
    Function WriteToCSV(ByVal psFileName As String, Optional ByVal psTableName As String = "", Optional ByVal pbAppend As Boolean = False) As Boolean

End Interface
