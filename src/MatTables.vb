''' <summary>A MatIO row: a material received or used.</summary>
Public Class MATIO
    Public OPDate As String = ""
    Public MatIONo As String = ""
    Public MatNo As String = ""
    Public MatName As String = ""
    Public MatType As String = ""
    Public MatUnit As String = ""
    Public MatPrice As Double
    Public InQty As Double
    Public SInQty As Double
    Public SOutQty As Double
    Public ScrapQty As Double
    Public Remark As String = ""
    Public StoreID As String = ""

    ''' <summary>Inserts the row; RNo and UpdDate come from the database.</summary>
    Public Function AddNew(ByVal poCnx As FitsConnection) As Boolean
        On Error GoTo ErrorHandler
        poCnx.ExecuteParams("INSERT INTO MatIO (OPDate, MatIONo, MatNo, MatName, MatType, MatUnit, MatPrice, InQty, SInQty, SOutQty, ScrapQty, Remark, StoreID)" &
            " VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12)", 0,
            OPDate, MatIONo, MatNo, MatName, MatType, MatUnit, MatPrice, InQty, SInQty, SOutQty, ScrapQty, Remark, StoreID)
        Return True
ErrorHandler:
        ErrorSave("MATIO_AddNew", Err.Description)
        Return False
    End Function
End Class

''' <summary>A MatList row: one material the store orders.</summary>
Public Class MATLIST
    Public MatNo As String = ""
    Public MatName As String = ""
    Public MatType As String = ""
    Public MatUnit As String = ""
    ''' <summary>The price as read, or as multiplied for a pack unit.</summary>
    Public MatPrice As Object = ""
    Public Remark As String = ""

    Public Function AddNew(ByVal poCnx As FitsConnection) As Boolean
        On Error GoTo ErrorHandler
        poCnx.ExecuteParams("INSERT INTO MatList (MatNo, MatName, MatType, MatUnit, MatPrice, Remark) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", 0,
            MatNo, MatName, MatType, MatUnit, MatPrice, Remark)
        Return True
ErrorHandler:
        ErrorSave("MATLIST_AddNew", Err.Description)
        Return False
    End Function
End Class

''' <summary>A MatOrder row: one line of a material order batch.</summary>
Public Class MATORDER
    Public OrderDate As String = ""
    Public OrderNo As String = ""
    Public MatNo As String = ""
    Public MatName As String = ""
    Public Qty As Object = ""
    Public MatPrice As Object = ""
    Public Remark As String = ""

    ''' <summary>Inserts the row; RNo and UpdDate come from the database.</summary>
    Public Function AddNew(ByVal poCnx As FitsConnection) As Boolean
        On Error GoTo ErrorHandler
        poCnx.ExecuteParams("INSERT INTO MatOrder (OrderDate, OrderNo, MatNo, MatName, Qty, MatPrice, Remark) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)", 0,
            OrderDate, OrderNo, MatNo, MatName, Qty, MatPrice, Remark)
        Return True
ErrorHandler:
        ErrorSave("MATORDER_AddNew", Err.Description)
        Return False
    End Function
End Class

''' <summary>An xxCode row: one code of a code type.</summary>
Public Class xxCODE
    Public CodeType As String = ""
    Public Code As String = ""
    Public Dscp As String = ""
    Public Remark As String = ""

    Public Function AddNew(ByVal poCnx As FitsConnection) As Boolean
        On Error GoTo ErrorHandler
        poCnx.ExecuteParams("INSERT INTO xxCode (CodeType, Code, Dscp, Remark) VALUES (@p0, @p1, @p2, @p3)", 0, CodeType, Code, Dscp, Remark)
        Return True
ErrorHandler:
        ErrorSave("xxCODE_AddNew", Err.Description)
        Return False
    End Function
End Class
