''' <summary>
''' Database kinds, plus an interface that runs SQL and returns record sets.
''' </summary>
Public Enum DBType
    Unknow = 0
    MSSQL = 1
    Access = 2
    Postgres
    SQLite
    Oracle
End Enum
Public Interface IConnection
    Function Execute(Optional ByVal psSQL As String = "", Optional ByRef piRecAffected As Integer = 0) As IRecordSetBase
End Interface
