''' <summary>An ID_User row of the menu database.</summary>
Public Class ID_USER
    Public GrpID As String = ""
    Public UserID As String = ""
    Public UserName As String = ""
    Public UserPwd As String = ""
    Public Remark As String = ""

    Public Function AddNew(ByVal poCnx As FitsConnection) As Boolean
        On Error GoTo ErrorHandler
        poCnx.ExecuteParams("INSERT INTO ID_User (GrpID, UserID, UserName, UserPwd, Remark) VALUES (@p0, @p1, @p2, @p3, @p4)", 0,
            GrpID, UserID, UserName, UserPwd, Remark)
        Return True
ErrorHandler:
        ErrorSave("ID_USER_AddNew", Err.Description)
        Return False
    End Function
End Class

''' <summary>A PO_H row: the head of a customer order, copied from head office.</summary>
Public Class PO_H
    Public OrderNo As String = ""
    Public OrderType As String = ""
    Public StoreID As String = ""
    Public CustName As String = ""
    Public Tel1 As String = ""
    Public ShipDate As String = ""
    Public ShipTime As String = ""
    Public ShipTerm As String = ""
    Public PayedAmt As String = ""
    Public Amt As String = ""
    Public Status As String = ""
    Public UpdUserID As String = ""
    Public UpdDate As String = ""

    Public Sub New()
    End Sub

    ''' <summary>The current row of poRs; a field the row lacks stays empty.</summary>
    Public Sub New(ByVal poRs As FitsRS)
        On Error Resume Next
        OrderNo = poRs("OrderNo")
        OrderType = poRs("OrderType")
        StoreID = poRs("StoreID")
        CustName = poRs("CustName")
        Tel1 = poRs("Tel1")
        ShipDate = poRs("ShipDate")
        ShipTime = poRs("ShipTime")
        ShipTerm = poRs("ShipTerm")
        PayedAmt = poRs("PayedAmt")
        Amt = poRs("Amt")
        Status = poRs("Status")
        UpdUserID = poRs("UpdUserID")
        UpdDate = poRs("UpdDate")
    End Sub

    ''' <summary>Inserts the row; an empty UpdDate becomes the database's now().</summary>
    Public Function AddNew(ByVal poCnx As FitsConnection) As Boolean
        On Error GoTo ErrorHandler
        poCnx.ExecuteParams("INSERT INTO PO_H (OrderNo, OrderType, StoreID, CustName, Tel1, ShipDate, ShipTime, ShipTerm, PayedAmt, Amt, Status, UpdUserID, UpdDate)" &
            " VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, COALESCE(CAST(@p12 AS timestamp), now()))", 0,
            OrderNo, OrderType, StoreID, CustName, Tel1, ShipDate, ShipTime, ShipTerm, PayedAmt, Amt, Status, UpdUserID, UpdDate)
        Return True
ErrorHandler:
        ErrorSave("PO_H_AddNew", Err.Description)
        Return False
    End Function
End Class

''' <summary>A PO_I row: one line of a customer order, copied from head office.</summary>
Public Class PO_I
    Public OrderNo As String = ""
    Public OrderType As String = ""
    Public ListNo As String = ""
    Public TypeNo As String = ""
    Public ItemName As String = ""
    Public ItemType As String = ""
    Public Price As String = ""
    Public Qty As String = ""
    Public Amt As String = ""
    Public Remark As String = ""

    Public Sub New()
    End Sub

    ''' <summary>The current row of poRs but its RNo; a field the row lacks stays empty.</summary>
    Public Sub New(ByVal poRs As FitsRS)
        On Error Resume Next
        OrderNo = poRs("OrderNo")
        OrderType = poRs("OrderType")
        ListNo = poRs("ListNo")
        TypeNo = poRs("TypeNo")
        ItemName = poRs("ItemName")
        ItemType = poRs("ItemType")
        Price = poRs("Price")
        Qty = poRs("Qty")
        Amt = poRs("Amt")
        Remark = poRs("Remark")
    End Sub

    ''' <summary>Inserts the row; RNo comes from the database.</summary>
    Public Function AddNew(ByVal poCnx As FitsConnection) As Boolean
        On Error GoTo ErrorHandler
        poCnx.ExecuteParams("INSERT INTO PO_I (OrderNo, OrderType, ListNo, TypeNo, ItemName, ItemType, Price, Qty, Amt, Remark) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)", 0,
            OrderNo, OrderType, ListNo, TypeNo, ItemName, ItemType, Price, Qty, Amt, Remark)
        Return True
ErrorHandler:
        ErrorSave("PO_I_AddNew", Err.Description)
        Return False
    End Function
End Class
