''' <summary>A MenuItem row, as the price-change file gives it.</summary>
Public Class MENUITEM
    Public RNo As String = ""
    Public TypeNo As String = ""
    ''' <summary>
    ''' ExecuteParams sends any non-empty value as its string form, and Nothing or "" as NULL.
    ''' </summary>
    Public ItemNo As Object = ""
    Public ItemName As String = ""
    Public ItemType As String = ""
    Public Price1 As String = ""
    Public Price2 As String = ""
    Public Price3 As String = ""
    Public KPtype As String = ""
    Public OpenCode As String = ""
    Public ItemCode As String = ""
    Public Remark As String = ""
    Public CtrlFlag As String = ""
    Public AvailTime As String = ""
    Public ImgFile As String = ""

    ''' <summary>Inserts the row; RNo and UpdDate come from the database.</summary>
    Public Function AddNew(ByVal poCnx As FitsConnection) As Boolean
        On Error GoTo ErrorHandler
        ' Parameters follow the column list, from @p0 TypeNo to @p13 ImgFile, and RNo is not sent.
        ' Any field left empty is stored as NULL.
        poCnx.ExecuteParams("INSERT INTO MenuItem (TypeNo, ItemNo, ItemName, ItemType, Price1, Price2, Price3, KPtype, OpenCode, ItemCode, Remark, CtrlFlag, AvailTime, ImgFile)" &
            " VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13)", 0,
            TypeNo, ItemNo, ItemName, ItemType, Price1, Price2, Price3, KPtype, OpenCode, ItemCode, Remark, CtrlFlag, AvailTime, ImgFile)
        Return True
ErrorHandler:
        ' Any error is logged under the method's name and reported as False rather than raised.
        ErrorSave("MENUITEM_AddNew", Err.Description)
        Return False
    End Function

    ''' <summary>Rewrites every field of the row RNo names and stamps UpdDate.</summary>
    Public Function Update(ByVal poCnx As FitsConnection) As Boolean
        On Error GoTo ErrorHandler
        ' RNo is @p14; an empty RNo becomes NULL, so "RNo = NULL" matches no row and the call
        ' still returns True.
        poCnx.ExecuteParams("UPDATE MenuItem SET TypeNo = @p0, ItemNo = @p1, ItemName = @p2, ItemType = @p3, Price1 = @p4, Price2 = @p5, Price3 = @p6, KPtype = @p7," &
            " OpenCode = @p8, ItemCode = @p9, Remark = @p10, CtrlFlag = @p11, AvailTime = @p12, ImgFile = @p13, UpdDate = now() WHERE RNo = @p14", 0,
            TypeNo, ItemNo, ItemName, ItemType, Price1, Price2, Price3, KPtype, OpenCode, ItemCode, Remark, CtrlFlag, AvailTime, ImgFile, RNo)
        Return True
ErrorHandler:
        ErrorSave("MENUITEM_Update", Err.Description)
        Return False
    End Function
End Class
