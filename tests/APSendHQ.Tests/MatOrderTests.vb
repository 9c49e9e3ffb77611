Imports System.Text.RegularExpressions

''' <summary>
''' The branch ordering window fmMatOrder: one test a job, through the form as the main window
''' opens it, then the rules the jobs rest on.
''' </summary>
Public Class MatOrderTests
    ''' <summary>
    ''' Returns the project's default form instances, the ones the application reaches by form name.
    ''' Setting frmDate.DatePicked or handling frmSelect through this object affects the same
    ''' instances the ordering window uses.
    ''' </summary>
    Private Shared Function Forms() As Global.APSendHQ.My.MyProject.MyForms
        Return Global.APSendHQ.My.MyProject.Forms
    End Function

    ''' <summary>MatList rows "MatNo,MatName,MatType,MatUnit,MatPrice,Remark".</summary>
    Private Shared Sub Mat(ByVal ParamArray paRows() As String)
        For Each lsRow As String In paRows
            ' Split gives one parameter per comma-separated field, @p0 to @p5, inserted by
            ' position into MatList. A trailing comma gives an empty Remark, and coalesce turns a
            ' null Remark into ''. A field cannot itself contain a comma.
            goFC.ExecuteParams("INSERT INTO MatList VALUES (@p0, @p1, @p2, @p3, @p4, coalesce(@p5, ''))", 0, Split(lsRow, ","))
        Next
    End Sub

    ''' <summary>MatOrder rows "OrderDate,OrderNo,MatNo,MatName,Qty".</summary>
    Private Shared Sub Orders(ByVal ParamArray paRows() As String)
        For Each lsRow As String In paRows
            ' OrderDate is given as "2026/12/16". Batch later looks rows up with "2026-12-16", so
            ' these tests rely on the database reading both as the same date.
            goFC.ExecuteParams("INSERT INTO MatOrder (OrderDate, OrderNo, MatNo, MatName, Qty) VALUES (@p0, @p1, @p2, @p3, @p4)", 0, Split(lsRow, ","))
        Next
    End Sub

    Private Shared Function Open(Optional ByVal pbShift As Boolean = False) As fmMatOrder
        ' The row goes in before the form is created because the tests see its effect as soon as
        ' the window opens. A second Open(True) without a reset adds a second ShiftMatRpt row.
        If pbShift Then goFC.Execute("INSERT INTO SysParam VALUES ('ShiftMatRpt', 'y')")
        Dim loForm As New fmMatOrder
        loForm.Show()
        ' Show raises Load. DoEvents then lets pending messages run, so the panels and grid are
        ' filled before the caller asserts.
        Application.DoEvents()
        Return loForm
    End Function

    ''' <summary>The texts of the visible buttons of a panel, joined by ",".</summary>
    Private Shared Function Shown(ByVal poPanel As Panel) As String
        Dim loTexts As New List(Of String)
        ' Controls are walked in collection order and hidden buttons are skipped. A panel of 18
        ' buttons with two in use therefore yields just "Cold,Dry".
        For Each loBtn As Control In poPanel.Controls
            If loBtn.Visible Then loTexts.Add(loBtn.Text)
        Next
        Return String.Join(",", loTexts)
    End Function

    Private Shared Function Btn(ByVal poPanel As Panel, ByVal piIndex As Integer) As Button
        ' Indexes every control, hidden ones included, and returns it as a Button. Index 0 is the
        ' panel's first button.
        Return poPanel.Controls(piIndex)
    End Function

    ''' <summary>The grid's lines, columns 1 to 9 joined by "|".</summary>
    Private Shared Function Grid(ByVal poForm As fmMatOrder) As String
        Dim loLines As New List(Of String)
        ' Row 0 is the header, so a grid with Rows = 1 yields "". Column 0 is never read.
        For liRow As Integer = 1 To poForm.fgTmp.Rows - 1
            Dim loCells As New List(Of String)
            ' For an added line, columns 1 to 9 read "M1|Flour|KG|1||fine|30|Dry|". Column 9 is
            ' empty until the line is saved, and then holds its RNo.
            For liCol As Integer = 1 To 9
                loCells.Add(poForm.fgTmp(liRow, liCol))
            Next
            loLines.Add(String.Join("|", loCells))
        Next
        Return String.Join(vbLf, loLines)
    End Function

    ''' <summary>Raises a control's Click or DoubleClick as a mouse would (labels have no PerformClick).</summary>
    Private Shared Sub Raise(ByVal poCtl As Control, ByVal psEvent As String)
        ' Finds Control's protected On<event> method (OnClick or OnDoubleClick) by reflection and
        ' invokes it, so the handlers run as on a mouse action. A misspelt event name makes
        ' GetMethod return Nothing and the Invoke throw.
        GetType(Control).GetMethod("On" & psEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(poCtl, {EventArgs.Empty})
    End Sub

    Private Shared Function Batch(ByVal psDate As String, ByVal psNo As String) As String
        ' Lines come in RNo order, and Qty::int prints a quantity of 5.00 as 5. When no row
        ' matches, string_agg yields null and coalesce makes it "". The date and batch are spliced
        ' straight into the SQL text.
        Return Scalar("SELECT coalesce(string_agg(MatName || ':' || Qty::int, ',' ORDER BY RNo), '') FROM MatOrder WHERE OrderDate = '" & psDate & "' AND OrderNo = '" & psNo & "'")
    End Function

    <Fact>
    Public Sub OpenShowsCategoriesFirstItemsAndTheNextDaysBatch()
        TestEnv.Reset()
        Mat("M1,Flour,Dry,KG,30,", "M3,Milk,Cold,L,40,fresh")
        ' M9 has no MatList row. Batch 2 and the 12/15 batch are there to show that the window
        ' loads only the date and batch it opens on.
        Orders("2026/12/16,1,M9,Gone,2", "2026/12/16,1,M3,Milk,4", "2026/12/16,2,M1,Flour,6", "2026/12/15,1,M1,Flour,9")
        Using New Dialogs()
            Dim loForm As fmMatOrder = Open()
            ' Cold gets code 001 even though its MatList row was inserted after Dry's.
            Assert.Equal("001=Cold,002=Dry", Scalar("SELECT string_agg(Code || '=' || Dscp, ',' ORDER BY Code) FROM xxCode WHERE CodeType = 'MatType'"))
            ' The category panel holds 18 buttons whatever the count of categories; the unused
            ' ones are hidden.
            Assert.Equal(18, loForm.pnlDispType.Controls.Count)
            Assert.Equal("Cold,Dry", Shown(loForm.pnlDispType))
            ' The first category is marked yellow, and its items, here only Milk, fill the item
            ' panel.
            Assert.Equal(Drawing.Color.Yellow, Btn(loForm.pnlDispType, 0).BackColor)
            Assert.Equal("Milk", Shown(loForm.pnlDispItem))
            Assert.EndsWith("2026/12/16", loForm.cmdOrderDate.Text)
            ' Without ShiftMatRpt the batch is 1 and there is no 查詢.
            Assert.Equal("1", loForm.txtOrderNo.Text)
            Assert.False(loForm.cmdQuery.Visible)
            ' A line whose material left MatList shows without its MatList columns.
            Assert.Matches("^M9\|Gone\|\|2\|\|\|\|\|\d+\nM3\|Milk\|L\|4\|\|fresh\|\|Cold\|\d+$", Grid(loForm))
            Assert.Empty(Dialogs.Shown)
            ' A type added later between two others gets the next free code and its button.
            Mat("M4,Ham,Deli,KG,9,")
            Dim loForm2 As fmMatOrder = Open()
            Assert.Equal("Cold,Dry,Deli", Shown(loForm2.pnlDispType))
            ' Both windows are separate instances, not the default form, so each is disposed here.
            loForm2.Dispose()
            loForm.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub CategoryButtonShowsItsItemsPageByPage()
        TestEnv.Reset()
        ' 31 items in one category, Bulk (which has the first button), is one more than a page of
        ' 30.
        For liI As Integer = 1 To 31
            Mat("A" & Format(liI, "00") & ",Item" & liI & ",Bulk,PC,1,")
        Next
        Mat("B1,Flour,Dry,KG,30,", "B2,Old,Dry,KG,1,X")
        Dim loForm As fmMatOrder = Open()
        Assert.Equal(30, Shown(loForm.pnlDispItem).Split(","c).Length)
        Assert.True(loForm.cmdNextPage.Visible)
        Assert.False(loForm.cmdPrevPage.Visible)
        ' The second page holds just the 31st item. Going back shows the first page again, with no
        ' previous-page button.
        loForm.cmdNextPage.PerformClick()
        Assert.Equal("Item31", Shown(loForm.pnlDispItem))
        Assert.False(loForm.cmdNextPage.Visible)
        loForm.cmdPrevPage.PerformClick()
        Assert.StartsWith("Item1,Item2,", Shown(loForm.pnlDispItem))
        Assert.False(loForm.cmdPrevPage.Visible)
        ' Items with the Remark X get no button; those without a Remark do.
        Btn(loForm.pnlDispType, 1).PerformClick()
        Assert.Equal("Flour", Shown(loForm.pnlDispItem))
        Assert.False(loForm.cmdNextPage.Visible)
        ' Exactly 30 items fill one page with no 下一頁.
        goFC.Execute("DELETE FROM MatList WHERE MatNo = 'A31'")
        Btn(loForm.pnlDispType, 0).PerformClick()
        Assert.False(loForm.cmdNextPage.Visible)
        loForm.Dispose()
    End Sub

    <Fact>
    Public Sub MoreCategoriesThanButtonsPageThroughNextPage()
        TestEnv.Reset()
        For liI As Integer = 1 To 37
            ' T01 to T37 give 37 categories, with codes 001 to 037.
            Mat("M" & liI & ",Item" & liI & "," & "T" & Format(liI, "00") & ",PC,1,")
        Next
        Dim loForm As fmMatOrder = Open()
        ' Over 30 categories give six rows of six buttons; the last leads to the 36th code.
        Assert.Equal(36, loForm.pnlDispType.Controls.Count)
        Dim loLast As Button = Btn(loForm.pnlDispType, 35)
        Assert.Equal("下一頁", loLast.Text)
        Assert.Equal("036", loLast.Tag)
        Assert.EndsWith("T34,T35,下一頁", Shown(loForm.pnlDispType))
        ' Page two shows T36, T37 and 下一頁 with an empty Tag. Clicking it then returns to the first
        ' page and its first category's items.
        loLast.PerformClick()
        Assert.Equal("T36,T37,下一頁", Shown(loForm.pnlDispType))
        Assert.Equal("", loLast.Tag)
        loLast.PerformClick()
        Assert.StartsWith("T01,T02,", Shown(loForm.pnlDispType))
        Assert.Equal("Item1", Shown(loForm.pnlDispItem))
        loForm.Dispose()
    End Sub

    <Fact>
    Public Sub OrderLineButtonsSetQuantityPriceAndRemark()
        TestEnv.Reset()
        Mat("M1,Flour,Dry,KG,30,fine")
        Dim loForm As fmMatOrder = Open()
        Dim loItem As Button = Btn(loForm.pnlDispItem, 0)
        ' A new line starts at quantity 1 with the MatList price and remark. Column 5 stays empty
        ' until it is set through cmdServType.
        loItem.PerformClick()
        Assert.Equal("M1|Flour|KG|1||fine|30|Dry|", Grid(loForm))
        Assert.Equal("Flour.fine", loForm.lblMsg.Text)
        loForm.cmdQtyAdd.PerformClick()
        ' The total label ends in a space, so the full string is compared.
        Assert.Equal("總數量:2 ", loForm.lblTotal.Text)
        loForm.cmdQtyMinus.PerformClick()
        Assert.Equal("1", loForm.fgTmp(1, 4))
        ' Scripts the input box: 12 is typed into txtInput, then OK is clicked. The price and the
        ' column-5 text are set the same way.
        Using New Dialogs("txtInput=12", "cmdOK")
            loForm.cmdQty.PerformClick()
        End Using
        ' 單價 is hidden in the window's design; shown here to reach its job.
        loForm.cmdSetPrice.Visible = True
        Using New Dialogs("txtInput=33", "cmdOK")
            loForm.cmdSetPrice.PerformClick()
        End Using
        Using New Dialogs("txtInput=rush", "cmdOK")
            loForm.cmdServType.PerformClick()
        End Using
        Assert.Equal("M1|Flour|KG|12|rush|fine|33|Dry|", Grid(loForm))
        Assert.Equal("總數量:12 ", loForm.lblTotal.Text)
        loForm.CmdOK.PerformClick()
        ' Confirming saves the price from the grid, 33, not the MatList price of 30.
        Assert.Equal("33", Scalar("SELECT MatPrice FROM MatOrder"))
        ' A second line of the same item; -1 at 1 removes it, and so does a quantity of text.
        loItem.PerformClick()
        Assert.Equal(3, loForm.fgTmp.Rows)
        ' The new line is current. Lowering it from 1 removes it, and the total stays 12 from the
        ' first line.
        loForm.cmdQtyMinus.PerformClick()
        Assert.Equal(2, loForm.fgTmp.Rows)
        Assert.Equal("總數量:12 ", loForm.lblTotal.Text)
        loForm.fgTmp.Row = 1
        Using New Dialogs("txtInput=abc", "cmdOK")
            loForm.cmdQty.PerformClick()
        End Using
        Assert.Equal(1, loForm.fgTmp.Rows)
        Assert.Equal("", loForm.lblTotal.Text)
        loForm.Dispose()
    End Sub

    <Fact>
    Public Sub PackRemarkOrdersWholePacks()
        TestEnv.Reset()
        ' The remark *BOX=12 orders whole boxes of 12 PC. The line's unit becomes BOX, its remark
        ' BOX=12PC, and its price 10 × 12 = 120.
        Mat("M2,Sugar,Dry,PC,10,*BOX=12")
        Dim loForm As fmMatOrder = Open()
        Btn(loForm.pnlDispItem, 0).PerformClick()
        Assert.Equal("M2|Sugar|BOX|1||BOX=12PC|120|Dry|", Grid(loForm))
        loForm.Dispose()
    End Sub

    <Fact>
    Public Sub ConfirmReplacesTheBatchAndShowsItFromTheTable()
        TestEnv.Reset()
        Mat("M1,Flour,Dry,KG,30,", "M3,Milk,Dry,L,40,")
        Orders("2026/12/16,1,M1,Flour,5", "2026/12/16,2,M1,Flour,7", "2026/12/17,1,M1,Flour,8")
        Dim loForm As fmMatOrder = Open()
        ' Item button 1 is Milk. Clicked once and raised once, it is added to the loaded batch 1
        ' with quantity 2.
        Btn(loForm.pnlDispItem, 1).PerformClick()
        loForm.cmdQtyAdd.PerformClick()
        loForm.CmdOK.PerformClick()
        ' Confirming rewrites only 12/16 batch 1, so Flour:5 stays and Milk:2 joins it. The other
        ' batch and date are untouched.
        Assert.Equal("Flour:5,Milk:2", Batch("2026-12-16", "1"))
        Assert.Equal("Flour:7", Batch("2026-12-16", "2"))
        Assert.Equal("Flour:8", Batch("2026-12-17", "1"))
        Dim lsRNo As String = Scalar("SELECT max(RNo) FROM MatOrder")
        ' The grid is reloaded from MatOrder after saving, so the Milk line now carries the newest
        ' RNo.
        Assert.Matches("^M1\|Flour\|KG\|5\|.*\nM3\|Milk\|L\|2\|.*\|" & lsRNo & "$", Grid(loForm))
        loForm.Dispose()
    End Sub

    <Fact>
    Public Sub ConfirmNeedsLinesAndWithShiftMatRptABatch()
        TestEnv.Reset()
        Mat("M1,Flour,Dry,KG,30,")
        Dim loForm As fmMatOrder = Open()
        loForm.CmdOK.PerformClick()
        Assert.Equal("沒有資料?", loForm.lblMsg.Text)
        loForm.Dispose()
        ' With ShiftMatRpt the batch starts empty and 查詢 is shown. Confirming a line then stops
        ' with a message and writes nothing.
        loForm = Open(True)
        Assert.Equal("", loForm.txtOrderNo.Text)
        Assert.True(loForm.cmdQuery.Visible)
        Btn(loForm.pnlDispItem, 0).PerformClick()
        Using New Dialogs()
            loForm.CmdOK.PerformClick()
        End Using
        Assert.Contains("需選取批次", Dialogs.Shown(0))
        Assert.Equal("0", Scalar("SELECT count(*) FROM MatOrder"))
        loForm.Dispose()
    End Sub

    <Fact>
    Public Sub OrderDateQueryAndBatchLabelShowTheirBatch()
        TestEnv.Reset()
        Mat("M1,Flour,Dry,KG,30,", "M3,Milk,Dry,L,40,")
        ' The Shift table supplies the batches offered by the batch label, here A then B.
        goFC.Execute("INSERT INTO Shift (ShiftID, ShiftName) VALUES ('A', 'Morning'), ('B', 'Night')")
        Orders("2026/12/16,A,M1,Flour,2", "2026/12/20,A,M3,Milk,3", "2026/12/20,0,M1,Flour,5")
        Dim loForm As fmMatOrder = Open(True)
        ' Clicking the batch label opens a list, and OK takes its first entry, A. The grid then
        ' shows 12/16 batch A.
        Using New Dialogs("cmdOK")
            Raise(loForm.lblOrderNo, "Click")
        End Using
        Assert.Equal("A", loForm.txtOrderNo.Text)
        Assert.StartsWith("M1|Flour|KG|2|", Grid(loForm))
        ' frmDate's DatePicked is preset, and its OK moves the window to 12/20. The batch stays A,
        ' which shows the Milk line.
        Forms.frmDate.DatePicked = "2026/12/20"
        Using New Dialogs("cmdOK")
            loForm.cmdOrderDate.PerformClick()
        End Using
        Assert.EndsWith("2026/12/20", loForm.cmdOrderDate.Text)
        Assert.StartsWith("M3|Milk|L|3|", Grid(loForm))
        ' 查詢 lists the date's batches, 0 and A; the first is picked.
        Using New Dialogs("cmdOK")
            loForm.cmdQuery.PerformClick()
        End Using
        Assert.Equal("0", loForm.txtOrderNo.Text)
        Assert.StartsWith("M1|Flour|KG|5|", Grid(loForm))
        loForm.Dispose()
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheBatchAndClearEmptiesTheGrid()
        TestEnv.Reset()
        Mat("M1,Flour,Dry,KG,30,")
        Orders("2026/12/16,1,M1,Flour,5", "2026/12/16,2,M1,Flour,7")
        Dim loForm As fmMatOrder = Open()
        loForm.fgTmp.Row = 1
        Using New Dialogs("cmdYes")
            ' The confirmation names date and batch as 2026/12/16-1. Yes deletes that batch only
            ' and empties the grid.
            loForm.cmdReturn.PerformClick()
        End Using
        Assert.Contains("確定要刪除本批次資料:2026/12/16-1?", Dialogs.Shown(0))
        Assert.Equal("", Batch("2026-12-16", "1"))
        Assert.Equal("Flour:7", Batch("2026-12-16", "2"))
        Assert.Equal(1, loForm.fgTmp.Rows)
        Btn(loForm.pnlDispItem, 0).PerformClick()
        ' Clearing empties the grid and blanks the total label.
        loForm.cmdClear.PerformClick()
        Assert.Equal(1, loForm.fgTmp.Rows)
        Assert.Equal("", loForm.lblTotal.Text)
        loForm.Dispose()
    End Sub

    <Fact>
    Public Sub ImportPOAddsEveryLineOfTheChosenOrders()
        TestEnv.Reset()
        ' P3 ships on 12/19, so picking 12/18 lists only P1 and P2. That is a header and two rows,
        ' hence fgList.Rows = 3.
        goFC.Execute("INSERT INTO PO_H (OrderNo, OrderType, CustName, ShipDate) VALUES ('P1', '2', 'Wang', '2026-12-18'), ('P2', '2', 'Lee', '2026-12-18'), ('P3', '2', 'Chen', '2026-12-19')")
        goFC.Execute("INSERT INTO PO_I (OrderNo, OrderType, ListNo, TypeNo, ItemName, ItemType, Price, Qty, Amt) VALUES " &
                     "('P1', '2', 1, 3, 'Cake', 'C', 50, 2, 100), ('P1', '2', 2, 3, 'Cookie', 'C', 10, 1, 10), ('P2', '2', 1, 4, 'Bread', 'B', 30, 1, 30)")
        Dim loForm As fmMatOrder = Open()
        ' 訂單入庫 is hidden in the window's design; shown here to reach its job.
        loForm.cmdImportPO.Visible = True
        Forms.frmDate.DatePicked = "2026/12/18"
        Dim loSelect As frmSelect = Forms.frmSelect
        ' Ticks row 1, P1, as soon as the list appears, before the scripted OK closes it. The two
        ' OKs answer the date dialog and the list.
        Dim loPick As EventHandler = Sub(s, e) If loSelect.Visible Then loSelect.fgList.IsSelected(1) = True
        AddHandler loSelect.VisibleChanged, loPick
        Using New Dialogs("cmdOK", "cmdOK")
            loForm.cmdImportPO.PerformClick()
        End Using
        RemoveHandler loSelect.VisibleChanged, loPick
        Assert.Equal(3, loSelect.fgList.Rows)
        ' Each PO_I line of P1 becomes a grid line with no MatNo. Its columns run ItemName,
        ' ItemType, Qty, Amt, 1, Price, TypeNo, then "PO:" and the order number.
        Assert.Equal("|Cake|C|2|100|1|50|3|PO:P1" & vbLf & "|Cookie|C|1|10|1|10|3|PO:P1", Grid(loForm))
        Assert.Equal(2, Dialogs.Shown.Count)
        ' With no order picked, confirming imports nothing.
        Using New Dialogs("cmdOK", "cmdOK")
            loForm.cmdImportPO.PerformClick()
        End Using
        Assert.Equal(3, loForm.fgTmp.Rows)
        loForm.Dispose()
    End Sub

    <Fact>
    Public Sub PrintPreviewsTheBatchMovementsOnAnInstalledPrinter()
        TestEnv.Reset()
        goFC.Execute("INSERT INTO MatIO (OPDate, MatIONo, MatName, InQty, SInQty, SOutQty, ScrapQty) VALUES " &
                     "('2026-12-15', '1', 'Flour', 5, 0, 1, 0), ('2026-12-15', '2', 'Milk', 3, 0, 0, 0), ('2026-12-14', '1', 'Sugar', 4, 0, 0, 0)")
        Dim loForm As fmMatOrder = Open()
        ' The printer name is read from the AP7/KP/CPrinter setting. An unknown name gives one
        ' message and no report.
        SaveSetting("AP7", "KP", "CPrinter", "NoSuchPrinter")
        Using New Dialogs("cmdClose")
            loForm.cmdPrint.PerformClick()
        End Using
        Assert.Equal(1, Dialogs.Shown.Count)
        Assert.Contains("帳單印表機未安裝:NoSuchPrinter", Dialogs.Shown(0))
        ' Under the tests "PDF" counts as installed. The preview's text reaches Dialogs.Shown and
        ' is closed with cmdClose.
        SaveSetting("AP7", "KP", "CPrinter", "PDF")
        ' The list is cleared so that the report is entry 0.
        Dialogs.Shown.Clear()
        Using New Dialogs("cmdClose")
            loForm.cmdPrint.PerformClick()
        End Using
        Dim lsReport As String = Dialogs.Shown(0)
        Assert.Contains("進貨入庫明細表", lsReport)
        ' Flour's row shows InQty, SInQty, SOutQty and ScrapQty as 5, 0, 1, 0. Milk from batch 2
        ' and Sugar from another date are not in the report.
        Assert.Matches("Flour\s+5\s+0\s+1\s+0", lsReport)
        Assert.DoesNotContain("Milk", lsReport)
        Assert.DoesNotContain("Sugar", lsReport)
        loForm.Dispose()
    End Sub

    ''' <summary>The program's DAT folder, beside its own folder (under the tests, the runner's).</summary>
    Private Shared Function AppDat() As String
        ' GetFullPath resolves "..", giving a DAT folder beside App.Path's folder.
        Return IO.Path.GetFullPath(IO.Path.Combine(App.Path, "../DAT"))
    End Function

    <Fact>
    Public Sub SendHQUploadsTheOrderDatesLines()
        TestEnv.Reset()
        Mat("M1,Flour,Dry,KG,30,", "M3,Milk,Dry,L,40,")
        Orders("2026/12/16,1,M1,Flour,5", "2026/12/16,2,M3,Milk,2", "2026/12/17,1,M1,Flour,8")
        ' DAT must exist for the upload to run; Finally removes it again.
        IO.Directory.CreateDirectory(AppDat)
        Try
            Dim loForm As fmMatOrder = Open()
            Using New Dialogs()
                loForm.cmdSendHQ.PerformClick()
            End Using
            Assert.Contains("訂貨檔上傳成功", Dialogs.Shown(0))
            ' The name is DDMO, the order date as yyyyMMdd, "_" and the store id 001. Only 12/16
            ' lines go, from both batches, with text quoted and quantities bare.
            Dim lsSent As String = FtpRoot & "/StoreDD/DDMO20261216_001.txt"
            Assert.Equal({"storeid,orderdate,orderno,matname,qty,matno", "'001','2026/12/16','1','Flour',5,'M1'", "'001','2026/12/16','2','Milk',2,'M3'"}, IO.File.ReadAllLines(lsSent))
            ' After a successful upload DAT holds just the .OK marker; the .txt is gone.
            Assert.Equal({"DDMO20261216_001.OK"}, Array.ConvertAll(IO.Directory.GetFiles(AppDat), Function(s) IO.Path.GetFileName(s)))
            Assert.True(loForm.cmdSendHQ.Visible)
            ' Without orders a header-only file goes, and the new .OK replaces the old.
            goFC.Execute("DELETE FROM MatOrder")
            Using New Dialogs()
                loForm.cmdSendHQ.PerformClick()
            End Using
            Assert.Equal("沒有當日訂貨資料", loForm.lblMsg.Text)
            ' With no lines the file holds only a header, spelt differently from the header above.
            ' The .OK is still the single file in DAT.
            Assert.Equal({"StoreID,OrderDate, OrderNo, MatName,Qty , MatNo"}, IO.File.ReadAllLines(lsSent))
            Assert.Equal({"DDMO20261216_001.OK"}, Array.ConvertAll(IO.Directory.GetFiles(AppDat), Function(s) IO.Path.GetFileName(s)))
            loForm.Dispose()
        Finally
            IO.Directory.Delete(AppDat, True)
        End Try
    End Sub

    <Fact>
    Public Sub SendHQReportsMissingFolderLoginAndUploadFailures()
        TestEnv.Reset()
        ' With DAT missing the upload stops at a message and the send button stays visible.
        If IO.Directory.Exists(AppDat) Then IO.Directory.Delete(AppDat, True)
        Dim loForm As fmMatOrder = Open()
        Using New Dialogs("cmdYes")
            loForm.cmdSendHQ.PerformClick()
        End Using
        Assert.Contains("資料夾不存在!", Dialogs.Shown(0))
        Assert.True(loForm.cmdSendHQ.Visible)
        IO.Directory.CreateDirectory(AppDat)
        Try
            ' The FTP password is read from the BKSendBHQ/FTP setting. Dialogs.Shown keeps growing
            ' across these steps, so the login failure is entry 1.
            SaveSetting("BKSendBHQ", "FTP", "FtpPassword", "wrong")
            Using New Dialogs()
                loForm.cmdSendHQ.PerformClick()
            End Using
            Assert.Contains("FTP登入失敗", Dialogs.Shown(1))
            Assert.True(loForm.cmdSendHQ.Visible)
            ' A folder of the file's name in StoreDD makes the upload fail: the .txt stays.
            SaveSetting("BKSendBHQ", "FTP", "FtpPassword", "store")
            ' A folder with the target file's name blocks the upload. The .txt then stays in DAT,
            ' and no .OK is written.
            IO.Directory.CreateDirectory(FtpRoot & "/StoreDD/DDMO20261216_001.txt")
            Using New Dialogs()
                loForm.cmdSendHQ.PerformClick()
            End Using
            Assert.Equal(3, Dialogs.Shown.Count)
            Assert.DoesNotContain("上傳成功", Dialogs.Shown(2))
            Assert.True(IO.File.Exists(AppDat & "/DDMO20261216_001.txt"))
            Assert.False(IO.File.Exists(AppDat & "/DDMO20261216_001.OK"))
            Assert.True(loForm.cmdSendHQ.Visible)
            loForm.Dispose()
        Finally
            IO.Directory.Delete(AppDat, True)
        End Try
    End Sub

    <Fact>
    Public Sub ExitHidesAndLabelsOpenLogErrorAndAmountFormat()
        TestEnv.Reset()
        Dim loForm As fmMatOrder = Open()
        Using New Dialogs()
            ' Clicking the title shows two messages, the first holding 10 as a separate number and
            ' the second 20.
            Raise(loForm.lblTitle, "Click")
        End Using
        Assert.Equal(2, Dialogs.Shown.Count)
        Assert.Matches("\b10\b", Dialogs.Shown(0))
        Assert.Matches("\b20\b", Dialogs.Shown(1))
        ' Double-clicking the date label with no log file only sets a message naming the file.
        Raise(loForm.lblDate, "DoubleClick")
        Assert.Equal("沒找到檔案:" & gLOGFile, loForm.lblMsg.Text)
        For Each lsFile As String In {gLOGFile, gERRFile}
            IO.File.WriteAllText(lsFile, "line of " & lsFile)
        Next
        Raise(loForm.lblDate, "DoubleClick")
        Raise(loForm.lblMode, "DoubleClick")
        For Each lsFile As String In {gLOGFile, gERRFile}
            Dim loText As Form = Nothing
            ' Each file opens in a window titled with its path. If none is found, loText stays
            ' Nothing and the Contains line throws.
            For Each loOpen As Form In Application.OpenForms
                If loOpen.Text = lsFile Then loText = loOpen
            Next
            Assert.Contains("line of " & lsFile, loText.Controls(0).Text)
            loText.Close()
        Next
        loForm.Dispose()
        ' 結束 from the window the main window opened: it hides, and the main window is usable again.
        Dim loMain As New fmAPSendHQ
        loMain.Show()
        Using New Dialogs("cmdExit")
            ' The main window opens the default fmMatOrder instance, and its 結束 is clicked. The
            ' window is hidden rather than disposed, and the main window is enabled again.
            loMain.cmdMatOrder.PerformClick()
        End Using
        Assert.False(Forms.fmMatOrder.Visible)
        Assert.False(Forms.fmMatOrder.IsDisposed)
        Assert.True(loMain.Enabled)
        loMain.Close()
    End Sub
End Class
