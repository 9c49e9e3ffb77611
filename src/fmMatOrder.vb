' Lets the user build a material order for one delivery date and batch, and save, delete, print,
' import and upload it. At startup, initForm builds two fixed grids of buttons: one for material
' types from xxCode 'MATTYPE' rows and one for MatList items. Clicking an item appends a line to
' the fgTmp grid, where quantity, remark and price can then be edited. The grid is only a working
' copy: CmdOK deletes the stored MatOrder rows for msOrderDate and the batch in txtOrderNo, writes
' the grid back, and reloads it through DispMatOrder. Most handlers read msOrderDate, txtOrderNo
' and mvShiftMatRpt. initForm runs in the constructor, before the Load event clicks the first type
' button.
Imports C1.Win.C1FlexGrid.Classic
Imports VSPrinter8Lib

Partial Public Class fmMatOrder
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces the grid with the saved lines of one date and batch. Unit, description and category
    ''' come from the current MatList row (blank when the material is no longer there), while price
    ''' and remark come from the saved order. When nothing is found, only the grid and its total are
    ''' cleared and the batch shown is left as it was.
    ''' </summary>
    Private Sub DispMatOrder(ByVal psOrderDate As String, ByVal psOrderNo As String)
        ' Errors jump to L1, which reports them through ErrorProc with the routine name and
        ' resumes at L0 to exit. Most routines in this form use the same pattern, so a failure
        ' part-way leaves the grid holding whatever rows were already added.
        On Error GoTo L1
        Dim lrsMatOrder As FitsRS
        Dim lrsMatList As FitsRS
        Dim loMatList As MATLIST
        Dim lsItemName As String = "", lsMsg As String = ""
        Dim lsMatNO As String, lsMatName As String = ""
        Dim liQty As Integer
        Dim lsRemark As String = ""
        Dim lsLine As String
        Dim lsMatType As String = "", lsTypeData As String = ""
        Dim lsTypeDscp As String = ""
        Dim dblTotal As Double

        ' Rows = 1 keeps only the header row, so the loaded lines replace any unsaved grid lines
        ' instead of being appended to them.
        fgTmp.Rows = 1
        vSQL = "SELECT * From MatOrder "
        vSQL = vSQL & " WHERE OrderDate = " & goFC.QuotDate(psOrderDate)
        vSQL = vSQL & " and OrderNo = " & QuotStr(psOrderNo)
        vSQL = vSQL & " Order By RNo "
        lrsMatOrder = goFC.Execute(vSQL)

        If lrsMatOrder.EOF Then
            lsMsg = _T("查不到資料!") & psOrderDate & "," & _T("批次:") & psOrderNo
        Else
            txtOrderNo.Text = psOrderNo
            lsRemark = ""
            Do While Not lrsMatOrder.EOF
                lsMatNO = "" & lrsMatOrder("MatNo")
                lsMatName = "" & lrsMatOrder("MatName")
                lsRemark = "" & lrsMatOrder("Remark")
                ' CInt rounds a fractional stored quantity to the nearest whole number, with
                ' halves going to the even number, so 2.5 shows as 2.
                liQty = CInt(ValFS(lrsMatOrder("Qty")))
                ' The lookup needs both MatNo and MatName to match, so a material whose name has
                ' changed in MatList also comes back with a blank unit, description and category.
                vSQL = "Select * From MatList Where MatNo = " & QuotStr(lsMatNO)
                vSQL = vSQL & " And MatName = " & QuotStr(lsMatName)
                lrsMatList = goFC.Execute(vSQL)
                ' The tab-separated fields follow the FGTMP_ column order. The first field is the
                ' current Rows count, which is the index the new row will get: with a header and
                ' two lines, Rows is 3 and the new line becomes row 3.
                lsLine = "" & fgTmp.Rows
                lsLine = lsLine & vbTab & lsMatNO
                lsLine = lsLine & vbTab & lsMatName
                lsLine = lsLine & vbTab & If(lrsMatList.EOF, "", lrsMatList("MatUnit"))
                lsLine = lsLine & vbTab & CStr(liQty)
                lsLine = lsLine & vbTab & lsRemark
                lsLine = lsLine & vbTab & If(lrsMatList.EOF, "", lrsMatList("Remark"))
                lsLine = lsLine & vbTab & lrsMatOrder("Matprice")
                lsLine = lsLine & vbTab & If(lrsMatList.EOF, "", lrsMatList("MatType"))
                ' Lines loaded here keep their stored RNo in the hidden column, while lines added
                ' by AddFgTmp leave it empty.
                lsLine = lsLine & vbTab & lrsMatOrder("RNo")
                fgTmp.AddItem(lsLine)
                lrsMatOrder.MoveNext()
            Loop
        End If
        ' CalcTotal also runs when no rows were found, and then it blanks the total label for the
        ' emptied grid.
        CalcTotal()
L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("DispMatOrder")
        Resume L0
    End Sub

    ''' <summary>
    ''' Shows the xxCODE 'StoreID' codes in frmCombo.PickRST. When a choice is made, it returns True
    ''' and puts the second value returned by the picker in psStoreID. When there are no codes or
    ''' the picker is cancelled, psStoreID is set to an empty string and the result stays False.
    ''' </summary>
    Private Function GetStoreID(ByRef psStoreID As String) As Boolean
        On Error GoTo L1
        Dim lrsCode As FitsRS
        Dim lsSelect As String = ""
        Dim lsData As String = ""

        GetStoreID = False
        vSQL = "SELECT Code, Dscp FROM xxCODE"
        vSQL = vSQL & " WHERE CodeType = 'StoreID'"
        vSQL = vSQL & " ORDER By Code"
        lrsCode = goFC.Execute(vSQL)
        If lrsCode.EOF Then
            psStoreID = ""
        Else
            Dim lsNo As String = "", lsPicked As String = ""
            If Not frmCombo.PickRST(lrsCode, lsNo, lsPicked, _T("序號"), _T("分店別")) Then
                psStoreID = ""
            Else
                psStoreID = lsPicked
                GetStoreID = True
            End If
        End If

L0:
        On Error Resume Next
        Exit Function
L1:
        ErrorProc("GetStoreID")
        Resume L0
    End Function

    ''' <summary>
    ''' Empties the grid and total and resets the batch number. It then turns Timer1 back on, which
    ''' cmdMenuItem_Click turns off when an item is added.
    ''' </summary>
    Private Sub ClearWorkData()
        On Error GoTo L1
        Dim lsItemCode As String = "", lsItemName As String = ""

        fgTmp.Rows = 1
        ' In batch mode the user must pick a batch, so the field is emptied; otherwise the single
        ' batch "1" is used. initForm calls this before it reads ShiftMatRpt, so it sets
        ' txtOrderNo again itself afterwards.
        If mvShiftMatRpt = "Y" Then
            txtOrderNo.Text = ""
        Else
            txtOrderNo.Text = "1"
        End If
        CalcTotal()
        Timer1.Enabled = True
L0:
        On Error Resume Next
        Exit Sub

L1:
        ErrorProc("ClearWorkData")
        Resume L0
    End Sub

    ''' <summary>
    ''' Appends one line for the material that matches both number and name. If no such material
    ''' exists, it shows a message and adds nothing. Adding the same material twice gives two
    ''' separate lines rather than a larger quantity.
    ''' </summary>
    Private Sub AddFgTmp(ByVal psMatNo As String, ByVal psItemName As String)
        On Error GoTo L1
        Dim lrsMatList As FitsRS
        Dim lsMsg As String = ""
        Dim lsData As String = ""
        Dim loMatList As New MATLIST
        Dim lsLine As String
        Dim lsParts As String()

        vSQL = "SELECT * From MatList "
        vSQL = vSQL & " WHERE MatNo = " & QuotStr(psMatNo)
        vSQL = vSQL & " and MatName = " & QuotStr(psItemName)
        lrsMatList = goFC.Execute(vSQL)
        If lrsMatList.EOF Then
            lsMsg = _T("本品項已經被刪除了!")
            frmSure.ShowMsg(lsMsg, "", True)
        Else
            With loMatList
                .MatNo = lrsMatList("MatNo")
                .MatName = lrsMatList("MatName")
                .Remark = lrsMatList("Remark")
                .MatUnit = lrsMatList("MatUnit")
                .MatPrice = lrsMatList("MatPrice")
                .MatType = lrsMatList("MatType")
                ' A MatList remark of the form "*unit=factor" describes a pack. The unit becomes
                ' the text between "*" and "=", the remark becomes the rest after "*" plus the
                ' base unit, and the price is multiplied by the factor. Example: remark "*box=12",
                ' unit "pc", price 5 gives unit "box", remark "box=12pc" and price 60. Only the
                ' text after the first "=" is used as the factor.
                If LeftFS(.Remark, 1) = "*" And (InStr(.Remark, "=") > 1) Then
                    lsParts = Split(.Remark, "=")
                    .Remark = Mid(.Remark, 2) & .MatUnit
                    .MatUnit = Mid(lsParts(0), 2)
                    .MatPrice = ValFS(lsParts(1)) * .MatPrice
                End If
            End With
            lsLine = "" & fgTmp.Rows
            lsLine = lsLine & vbTab & loMatList.MatNo
            lsLine = lsLine & vbTab & loMatList.MatName
            lsLine = lsLine & vbTab & loMatList.MatUnit
            ' Every new line starts at quantity 1; the quantity buttons change it afterwards.
            lsLine = lsLine & vbTab & CStr(1)
            ' The order remark column starts empty; cmdServType_Click fills it, and CmdOK saves
            ' it.
            lsLine = lsLine & vbTab
            lsLine = lsLine & vbTab & loMatList.Remark
            lsLine = lsLine & vbTab & CStr(loMatList.MatPrice)
            lsLine = lsLine & vbTab & loMatList.MatType
            ' The RNo column stays empty for a new line until the order is saved and reloaded.
            lsLine = lsLine & vbTab
            fgTmp.AddItem(lsLine)
            ' Selecting the new row makes the quantity, remark and price buttons act on it, and
            ' raises AfterRowColChange, which shows its name in lblMsg.
            fgTmp.Row = fgTmp.Rows - 1
        End If
L0:
        On Error Resume Next
        Exit Sub

L1:
        ErrorProc("AddFgTmp")
        Resume L0
    End Sub

    ''' <summary>
    ''' Picks how many rows of six type buttons to build from the number of MATTYPE codes. More than
    ''' 30 codes gives 6 rows, 25–30 gives 5, 19–24 gives 4, and anything fewer gives 3. For
    ''' example, 20 codes give 4 rows, which is 24 buttons. The preset 5 is returned if the count
    ''' query returns no row or fails. When there are more codes than buttons, DispMatType pages
    ''' them.
    ''' </summary>
    Private Function SetTypeRow() As Integer
        On Error GoTo L1
        Dim iRowCount As Integer, lrstmp As FitsRS
        Dim lsSql As String = ""
        Dim lsData As String = ""
        Dim iTypeCount As Integer

        SetTypeRow = 5
        lsSql = "Select Count(*) as TypeCount From xxCode Where upper(CodeType) = 'MATTYPE' "
        lrstmp = goFC.Execute(lsSql)
        If lrstmp.EOF Then Exit Function

        iTypeCount = CInt(lrstmp("TypeCount"))
        If iTypeCount > 30 Then
            SetTypeRow = 6
        ElseIf iTypeCount > 24 Then
            SetTypeRow = 5
        ElseIf iTypeCount > 18 Then
            SetTypeRow = 4
        Else
            SetTypeRow = 3
        End If
L0:
        On Error Resume Next
        Exit Function

L1:
        ErrorProc("SetTypeRow")
        Resume L0
    End Function

    ''' <summary>
    ''' Replaces the panel's controls with a piRows by piCols grid of new buttons and appends each
    ''' button to pList without clearing it first. Button sizes come from the panel's current size,
    ''' so initForm sets the panel heights before calling this.
    ''' </summary>
    Private Sub AddButtonToPanel(ByRef pPanel As System.Windows.Forms.Panel, _
                                 ByVal piRows As Integer, ByVal piCols As Integer, _
                                 ByRef pList As List(Of Button))

        On Error GoTo L1
        Dim iMargin As Integer
        Dim iBtnH As Integer, iBtnW As Integer
        Dim i As Integer, j As Integer
        Dim lBtn As Button

        If piRows <= 0 Then
            Exit Sub
        End If
        pPanel.Controls.Clear()
        iMargin = 3
        ' Three-pixel margins surround every button. For example, a panel 600 wide with 6 columns
        ' gives Int((600 − 21) / 6) = 96 per button, and the third column starts at 3 + 2 × 99 =
        ' 201.
        iBtnH = Int((pPanel.Height - (piRows + 1) * iMargin) / piRows)
        iBtnW = Int((pPanel.Width - (piCols + 1) * iMargin) / piCols)
        For i = 0 To piRows - 1
            For j = 0 To piCols - 1
                lBtn = New System.Windows.Forms.Button
                lBtn.Width = iBtnW
                lBtn.Height = iBtnH
                lBtn.Left = iMargin + j * (iMargin + iBtnW)
                lBtn.Top = iMargin + i * (iMargin + iBtnH)
                lBtn.FlatStyle = System.Windows.Forms.FlatStyle.Standard
                pPanel.Controls.Add(lBtn)
                ' The panel name alone decides whether a button acts as a type button or an item
                ' button, so renaming pnlDispType would turn its buttons into item buttons.
                If pPanel.Name = "pnlDispType" Then
                    ' mvMenuTypeFontSize and mvMenuItemFontSize have already been limited to 7–18
                    ' by initForm when this runs.
                    lBtn.Font = New Font("", CSng(mvMenuTypeFontSize))
                    lBtn.BackColor = System.Drawing.Color.Yellow
                    AddHandler lBtn.Click, AddressOf cmdMenuType_Click
                Else
                    lBtn.Font = New Font("", CSng(mvMenuItemFontSize))
                    lBtn.BackColor = System.Drawing.Color.Ivory
                    AddHandler lBtn.Click, AddressOf cmdMenuItem_Click
                End If
                ' Buttons are added row by row, so button (i, j) sits at index i × piCols + j.
                ' DispMatType and DispMatList fill the buttons in that order and use the list's
                ' count as the page size.
                pList.Add(lBtn)
            Next j
        Next i
L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("AddButtonToPanel")
        Resume L0
    End Sub

    ''' <summary>
    ''' A button captioned with the next-page text carries in its Tag the code of the first type not
    ''' yet shown, and redraws the type panel from that code. Any other button shows page 1 of its
    ''' type's items. cmdPrevPage.Tag is used to remember the current type, and cmdNextPage.Tag
    ''' holds the page number.
    ''' </summary>
    Private Sub cmdMenuType_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMenuType.Click
        On Error GoTo L1
        Dim lBtn As Button
        Dim lsText As String

        lBtn = TryCast(sender, Button)
        lsText = lBtn.Text
        ' The caption is the xxCode description, and DispMatList matches it against
        ' MatList.MatType. CheckMatTypeCode keeps the two in line by creating codes whose
        ' description is the MatList type text.
        msMatType = lBtn.Text
        If lBtn.Text = _T("下一頁") Then
            msMatType = CStr(lBtn.Tag)
            DispMatType(msMatType)
        Else
            DispMatList(msMatType, "", 1)
            cmdPrevPage.Tag = msMatType
            cmdNextPage.Tag = 1
            cmdPrevPage.Visible = False
            fgTmp.Focus()
        End If
L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("cmdMenuType_Click")
        Resume L0
    End Sub

    ''' <summary>
    ''' DispMatList puts the item's MatNo in the button's Tag and its MatName in the caption, and
    ''' AddFgTmp needs both to find the material. Timer1 stops, which freezes the clock in lblMode
    ''' until ClearWorkData restarts it.
    ''' </summary>
    Private Sub cmdMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMenuItem.Click
        On Error GoTo L1
        Dim lBtn As Button
        Dim lsText As String
        Dim lsMatNo As String

        Timer1.Enabled = False
        If miTypeNo >= 0 Then
            lBtn = TryCast(sender, Button)
            lsText = lBtn.Text
            lsMatNo = CStr(lBtn.Tag)
            AddFgTmp(lsMatNo, lsText)
            CalcTotal()
        End If
L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("cmdMenuItem_Click")
        Resume L0
    End Sub

    ''' <summary>
    ''' Reads the current type from cmdPrevPage.Tag and the page number from cmdNextPage.Tag, both
    ''' set by cmdMenuType_Click. It then shows the next page. DispMatList hides cmdNextPage itself
    ''' when no items remain after that page.
    ''' </summary>
    Private Sub cmdNextPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNextPage.Click
        On Error GoTo L1
        Dim lsDscp As String
        Dim liPage As Integer

        lsDscp = CStr(cmdPrevPage.Tag)
        liPage = Val(cmdNextPage.Tag)
        liPage = liPage + 1
        DispMatList(lsDscp, "", liPage)
        cmdNextPage.Tag = liPage
        cmdPrevPage.Visible = True
L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("cmdNextPage_Click")
        Resume L0
    End Sub

    ''' <summary>
    ''' Steps back one page. cmdNextPage is shown after DispMatList runs because the page just left
    ''' still follows. cmdPrevPage hides itself on page 1.
    ''' </summary>
    Private Sub cmdPrevPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrevPage.Click
        On Error GoTo L1
        Dim lsDscp As String
        Dim liPage As Integer

        lsDscp = CStr(cmdPrevPage.Tag)
        liPage = Val(cmdNextPage.Tag)
        liPage = liPage - 1
        DispMatList(lsDscp, "", liPage)
        cmdNextPage.Tag = liPage
        cmdNextPage.Visible = True
        If liPage = 1 Then
            cmdPrevPage.Visible = False
        Else
            cmdPrevPage.Visible = True
        End If
L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("cmdPrevPage_Click")
        Resume L0
    End Sub

    ''' <summary>
    ''' Makes sure every distinct MatList.MatType has an xxCode 'MatType' row whose description is
    ''' that text. initForm runs this before drawing the type buttons, so a category that only
    ''' exists in MatList still gets a button.
    ''' </summary>
    Private Sub CheckMatTypeCode()
        On Error GoTo L1
        Dim I As Integer, lrstmp As FitsRS
        Dim lsSql As String = "", lsData As String = ""
        Dim rsMatType As FitsRS
        Dim lsMatType As String
        Dim loCode As xxCODE

        goFC.SQL = "select distinct mattype from matlist " & _
                   " order by mattype "
        rsMatType = goFC.Execute("")
        If rsMatType.EOF Then
            Exit Sub
        End If
        I = 0
        ' One xxCODE object serves every insert; each field is set again before each AddNew.
        loCode = New xxCODE
        While Not rsMatType.EOF
            I = I + 1
            lsMatType = rsMatType("MatType")
            lsSql = "Select * From xxCode Where CodeType = 'MatType' "
            lsSql = lsSql & " and Dscp = " & QuotStr(lsMatType)
            lrstmp = goFC.Execute(lsSql)
            ' A type counts as present when an xxCode row has exactly that text as its
            ' description; its code is not checked.
            If Not lrstmp.EOF Then
            Else
                With loCode
                    .CodeType = "MatType"
                    ' The code is one more than the highest MatType code, padded to three digits,
                    ' e.g. after "006" the next type gets "007". Existing codes are left as they
                    ' are.
                    lrstmp = goFC.Execute("Select max(Code) From xxCode Where CodeType = 'MatType'")
                    .Code = FormatFS(ValFS(lrstmp(0)) + 1, "000")
                    .Dscp = lsMatType
                    .Remark = ""
                    ' A failed insert is only logged, and the loop goes on with the next type.
                    If Not .AddNew(goFC) Then
                        WriteAPLog("CheckMatTypeCode", "AddMatType", _T("新增失敗"))
                    End If
                End With
            End If
            rsMatType.MoveNext()
        End While
L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("CheckMatTypeCode")
        Resume L0
    End Sub

    ''' <summary>
    ''' Holds the type buttons created by AddButtonToPanel in row-by-row order. DispMatType uses
    ''' their count as the page size, and the Load event clicks the first one.
    ''' </summary>
    Dim mTypeButtonList As New List(Of Button)
    ''' <summary>
    ''' Holds the item buttons; initForm always builds 5 × 6 = 30 of them, which is DispMatList's
    ''' page size.
    ''' </summary>
    Dim mItemButtonList As New List(Of Button)
    Dim miTypeNo As Integer = 0
    Dim msMatType As String = ""
    ''' <summary>
    ''' "Y", after upper-casing, turns on batch mode: the batch field starts empty, the batch query
    ''' button is shown, and saving needs a batch.
    ''' </summary>
    Dim mvShiftMatRpt As String
    ''' <summary>
    ''' Holds the delivery date as text formatted with gCalendar. Loading, saving, deleting,
    ''' printing the order slip and uploading all use this date.
    ''' </summary>
    Dim msOrderDate As Object
    Dim msInCode As String = ""
    ''' <summary>
    ''' Comes from the MenuTypeFontSize parameter and is limited to 7–18 by initForm.
    ''' </summary>
    Dim mvMenuTypeFontSize As Object
    Dim mvMenuItemFontSize As Object

    Private Const C_ITEMPRICEOFF As Double = 0.01
    ''' <summary>
    ''' These are the fgTmp column indexes. They must match the header order set in initForm and the
    ''' tab order of the lines built in DispMatOrder and AddFgTmp.
    ''' </summary>
    Private Const FGTMP_ListNo As Integer = 0
    Private Const FGTMP_MatNo As Integer = 1
    Private Const FGTMP_MatName As Integer = 2
    Private Const FGTMP_MatUnit As Integer = 3
    Private Const FGTMP_Qty As Integer = 4
    Private Const FGTMP_Remark As Integer = 5
    Private Const FGTMP_MatRemark As Integer = 6
    Private Const FGTMP_MatPrice As Integer = 7
    Private Const FGTMP_MatType As Integer = 8
    Private Const FGTMP_RNo As Integer = 9

    ''' <summary>
    ''' The order of steps matters. Type codes are created before the type buttons are filled, panel
    ''' heights are set before buttons are built, buttons exist before DispMatType fills them, and
    ''' the grid header is set before any line is loaded. Finally, the batch mode is read before the
    ''' first DispMatOrder.
    ''' </summary>
    Private Sub initForm()
        On Error GoTo L1
        Dim dblHalfSale As Double, dblIWage As Double
        Dim cMsg As String
        Dim cFileName As String
        Dim lblhintTitle As New ToolTip()
        Dim iTypeRows As Integer

        Me.Text = ""
        Me.ControlBox = False
        Me.Top = 0 : Me.Left = 0
        Me.Cursor = Cursors.WaitCursor
        lblhintTitle.SetToolTip(lblProgID, App.UpdateDate)
        initCaption(Me)
        CheckMatTypeCode()
        lblDate.Text = Format(Now, gCalendar)
        lblUserID.Text = gUserID
        Timer1.Interval = 1000
        Timer1.Enabled = True
        pnlMenu.Top = 1
        pnlMenu.Left = 1
        ' A missing or out-of-range parameter falls back to the default. For example, "20" or no
        ' value at all gives 12, while "10" is kept as 10.
        If Not goFC.GetParamValue("MenuTypeFontSize", mvMenuTypeFontSize) Then
            mvMenuTypeFontSize = 12
        Else
            mvMenuTypeFontSize = Val(mvMenuTypeFontSize)
        End If
        If mvMenuTypeFontSize > 18 Or mvMenuTypeFontSize < 7 Then
            mvMenuTypeFontSize = 12
        End If
        If Not goFC.GetParamValue("MenuItemFontSize", mvMenuItemFontSize) Then
            mvMenuItemFontSize = 11
        Else
            mvMenuItemFontSize = Val(mvMenuItemFontSize)
        End If
        If mvMenuItemFontSize > 18 Or mvMenuItemFontSize < 7 Then
            mvMenuItemFontSize = 11
        End If
        ' The type panel's height depends on the number of rows: 3 rows give 165, 4 give 200, 5
        ' give 225 and 6 give 270.
        iTypeRows = SetTypeRow()
        If iTypeRows < 4 Then
            pnlDispType.Height = iTypeRows * (55)
        ElseIf iTypeRows < 5 Then
            pnlDispType.Height = iTypeRows * (50)
        Else
            pnlDispType.Height = iTypeRows * (45)
        End If

        pnlFunc.Top = pnlDispType.Height + 3
        pnlDispItem.Top = pnlFunc.Top + pnlFunc.Height + 3
        pnlDispItem.Left = pnlFunc.Left
        ' The item panel takes what is left of a 670 height after the type panel and 95 more. With
        ' 3 type rows that is 670 − 165 − 95 = 410.
        pnlDispItem.Height = 670 - pnlDispType.Height - 95
        AddButtonToPanel(pnlDispType, iTypeRows, 6, mTypeButtonList)
        AddButtonToPanel(pnlDispItem, 5, 6, mItemButtonList)

        ' An empty code shows the type codes from the first one.
        DispMatType("")
        FGSetHeader(fgTmp, _T("序|編號|物料名稱|單位|數量|備註|說明|單價|類別|RNo"))
        With fgTmp
            .FontSize = 12
            .ColWidth(FGTMP_ListNo) = 24
            .ColWidth(FGTMP_MatName) = 160
            .ColWidth(FGTMP_MatNo) = 60
            .ColWidth(FGTMP_Qty) = 45
            .ColWidth(FGTMP_MatUnit) = 40
            .ColWidth(FGTMP_Remark) = 60
            .ColWidth(FGTMP_MatRemark) = 60
            ' The price, type and RNo columns are hidden but still hold data. CmdOK saves the
            ' price from its column, and cmdImportPO_Click writes the type and RNo columns.
            .ColHidden(FGTMP_MatPrice) = True
            .ColHidden(FGTMP_MatType) = True
            .ColHidden(FGTMP_RNo) = True
        End With
        ClearWorkData()
        If Not goFC.GetParamValue("ShiftMatRpt", mvShiftMatRpt) Then
            mvShiftMatRpt = ""
        Else
            mvShiftMatRpt = UCase(mvShiftMatRpt)
        End If
        If mvShiftMatRpt = "Y" Then
            txtOrderNo.Text = ""
            cmdQuery.Visible = True
        Else
            txtOrderNo.Text = "1"
            cmdQuery.Visible = False
        End If
        ' The delivery date defaults to the day after gOPDate. DateAdd rolls over month and year
        ' ends.
        msOrderDate = FormatFS(DateAdd(DateInterval.Day, 1, CVDate(gOPDate)), gCalendar)
        cmdOrderDate.Text = _T("進貨日期") & ":" & vbCrLf & msOrderDate
        ' Loads any lines already saved for that date and the starting batch.
        DispMatOrder(msOrderDate, txtOrderNo.Text)
        C1SizerLight1.Enabled = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.KeyPreview = True
        Me.Cursor = Cursors.Default
L0:
        On Error Resume Next
        Exit Sub

L1:
        ErrorProc("InitForm")
        Resume L0
    End Sub


    ''' <summary>
    ''' Double-clicking the date label opens the application log file if it exists; otherwise the
    ''' missing path is shown in lblMsg.
    ''' </summary>
    Private Sub lblDate_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDate.DoubleClick
        On Error GoTo L1
        Dim cMsg As String = "", cData As String = ""
        If FileExists(gLOGFile) Then
            OpenTxtFile(gLOGFile)
        Else
            cMsg = _T("沒找到檔案:") & gLOGFile
            DisplblMsg(lblMsg, cMsg)
        End If
L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("lblDate_DoubleClick")
        Resume L0
    End Sub

    ''' <summary>
    ''' Double-clicking the clock label opens the error file in the same way.
    ''' </summary>
    Private Sub lblMode_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMode.DoubleClick
        On Error GoTo L1
        Dim cMsg As String = "", cData As String = ""
        If FileExists(gERRFile) Then
            OpenTxtFile(gERRFile)
        Else
            cMsg = _T("沒找到檔案:") & gERRFile
            DisplblMsg(lblMsg, cMsg)
        End If
L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("lblMode_DoubleClick")
        Resume L0
    End Sub

    ''' <summary>
    ''' Renumbers the ListNo column 1..n after rows are added or removed, and adds up the quantities
    ''' with ValFS.
    ''' </summary>
    Private Sub CalcTotal()
        On Error GoTo L1
        Dim i As Integer
        Dim dblTotal As Decimal

        If fgTmp.Rows <= 1 Then
            lblTotal.Text = ""
            Exit Sub
        End If
        dblTotal = 0
        For i = 1 To fgTmp.Rows - 1
            fgTmp(i, FGTMP_ListNo) = i
            dblTotal = dblTotal + ValFS(fgTmp(i, FGTMP_Qty))
        Next i
        ' A sum of zero or less leaves the label as it was; only an empty grid is blanked above.
        If dblTotal > 0 Then
            lblTotal.Text = _T("總數量") & ":" & CStr(dblTotal) & " "
        End If
L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("CalcTotal")
        Resume L0
    End Sub

    ''' <summary>
    ''' Fills the type buttons with MATTYPE codes from psTypeCode onward, in code order. With 18
    ''' buttons and 25 codes, buttons 0–16 get codes 1–17 and button 17 becomes the next-page
    ''' button, with code 18 in its Tag. Clicking it fills buttons 0–7 with codes 18–25 and hides
    ''' buttons 8–16. Button 17 becomes a next-page button with an empty Tag, which leads back to
    ''' the first page.
    ''' </summary>
    Private Sub DispMatType(ByVal psTypeCode As String)
        On Error GoTo L1    ' 顯示MENU 的 TYPE BUTTON
        Dim liTypeCount As Integer
        Dim I As Integer, lrsList As FitsRS
        Dim lsVar As Object
        Dim lsCode As String
        Dim lsDscp As String
        Dim loBtn As Button
        Dim J As Integer
        Dim liButtonCount As Integer

        liButtonCount = mTypeButtonList.Count
        vSQL = "SELECT Count(*) as CountType FROM xxCode "
        vSQL = vSQL & " WHERE upper(CodeType) = 'MATTYPE' "
        If psTypeCode <> "" Then
            vSQL = vSQL & "  And Code >= " & QuotStr(psTypeCode)
        End If
        lrsList = goFC.Execute(vSQL)

        If lrsList.EOF Then
            Exit Sub
        End If
        ' The count decides whether a next-page button is needed: exactly as many codes as buttons
        ' fills every button with no next page.
        liTypeCount = lrsList("CountType")
        vSQL = "SELECT Code, Dscp, Remark FROM xxCode "
        vSQL = vSQL & " WHERE upper(CodeType) = 'MATTYPE' "
        If psTypeCode <> "" Then
            vSQL = vSQL & "  And Code >= " & QuotStr(psTypeCode)
        End If
        vSQL = vSQL & " ORDER By Code, Dscp "
        lrsList = goFC.Execute(vSQL)
        I = -1
        Do While Not lrsList.EOF
            I = I + 1
            If I >= liTypeCount Then Exit Do
            loBtn = mTypeButtonList(I)
            loBtn.Visible = True
            ' Only the last button can become the next-page button, and only when codes are left
            ' beyond it. Its Tag is the code of the record not shown, which the next page starts
            ' from because of the ">=" filter.
            If I = liButtonCount - 1 Then
                If liTypeCount > liButtonCount Then
                    loBtn.Tag = lrsList("Code")
                    loBtn.Text = _T("下一頁")
                    Exit Do
                End If
            End If
            loBtn.Tag = lrsList("Code")
            loBtn.Text = lrsList("Dscp")
            lsVar = lrsList("Remark")
            lrsList.MoveNext()
        Loop
        ' Buttons after the last filled one are emptied and hidden. On any page after the first,
        ' the final button instead links back to the start.
        For J = I + 1 To mTypeButtonList.Count - 1
            loBtn = mTypeButtonList(J)
            If psTypeCode <> "" Then
                If J = mTypeButtonList.Count - 1 Then
                    loBtn.Tag = ""
                    loBtn.Text = _T("下一頁")
                Else
                    loBtn.Text = ""
                    loBtn.Visible = False
                End If
            Else
                loBtn.Text = ""
                loBtn.Visible = False
            End If
        Next J
L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("DispMatType")
        Resume L0
    End Sub

    ''' <summary>
    ''' Fills the 30 item buttons with page piPage of the items whose MatType equals psTypeDscp,
    ''' ordered by MatNo and MatName.
    ''' </summary>
    Private Sub DispMatList(ByVal psTypeDscp As String, _
                            ByVal psColor As String, _
                            ByVal piPage As Integer)
        On Error GoTo L1    ' 顯示 ITEM  BUTTON
        Dim liCount As Integer, lrsList As FitsRS
        Dim I As Integer, loBtn As Button, lsVar As String
        Dim lsBarCode As String
        Dim lsItemName As String
        Dim liSkipItemCount As Integer
        Dim liButtonCount As Integer

        liButtonCount = mItemButtonList.Count
        vSQL = "SELECT * From MatList "
        vSQL = vSQL & " WHERE MatType = " & QuotStr(psTypeDscp)
        ' The condition Remark <> 'X' drops items marked X. Under SQL comparison rules, it also
        ' drops items whose Remark is NULL.
        vSQL = vSQL & "  AND Remark <> 'X' "
        vSQL = vSQL & " ORDER BY MatNo, MatName "
        lrsList = goFC.Execute(vSQL)
        liSkipItemCount = -1
        ' Skips exactly (piPage − 1) × button-count records. For page 3 with 30 buttons, the loop
        ' moves past 60 records, and the 61st pass exits before moving.
        If piPage > 1 Then
            Do While Not lrsList.EOF
                liSkipItemCount = liSkipItemCount + 1
                If liSkipItemCount >= (piPage - 1) * liButtonCount Then Exit Do
                lrsList.MoveNext()
            Loop
        End If
        liSkipItemCount = 0
        Do While Not lrsList.EOF
            mItemButtonList(liSkipItemCount).Tag = lrsList("MatNo")
            mItemButtonList(liSkipItemCount).Text = lrsList("MatName")
            mItemButtonList(liSkipItemCount).Visible = True
            liSkipItemCount = liSkipItemCount + 1
            lrsList.MoveNext()
            If liSkipItemCount >= liButtonCount Then
                Exit Do
            End If
        Loop
        ' Hides the buttons left over on a short last page.
        Do While liSkipItemCount < liButtonCount
            mItemButtonList(liSkipItemCount).Visible = False
            liSkipItemCount = liSkipItemCount + 1
        Loop
        ' The next-page button shows only while records remain after this page. With exactly 60
        ' items, page 2 ends at EOF, so no empty page 3 is offered.
        If lrsList.EOF Then
            cmdNextPage.Visible = False
        Else
            cmdNextPage.Visible = True
        End If
L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("DispMatList")
        Resume L0
    End Sub

    ''' <summary>
    ''' Shows the current time each second, using the 1000 ms interval set in initForm.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        lblMode.Text = Format(Now, "HH:mm:ss")
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        On Error Resume Next
        ' Hides the form instead of closing it, so the instance and its state remain. The dialog
        ' result ends ShowDialog as Hide does on Windows; under Mono Hide alone leaves the main
        ' window disabled.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' initForm runs here, so the database reads and button building happen when the form is
    ''' constructed, before it is shown.
    ''' </summary>
    Public Sub New()
        ' 此為設計工具所需的呼叫。
        InitializeComponent()

        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
        initForm()
    End Sub

    ''' <summary>
    ''' Shows the first type's items as soon as the form opens; this needs the buttons that the
    ''' constructor built.
    ''' </summary>
    Private Sub fmMatOrder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mTypeButtonList(0).PerformClick()
    End Sub

    Private Sub lblTitle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblTitle.Click
        ' Shows the fixed amounts 9.9 and 19.9 formatted with gAmtFmt, one message each.
        On Error GoTo L1
        Dim iUnits As Decimal
        Dim lsData As String = "", lsWork As String = ""

        iUnits = 9.9
        lsData = FormatFS(iUnits, gAmtFmt)
        frmMsg.ShowMsg(lsData)

        iUnits = 19.9
        lsData = FormatFS(iUnits, gAmtFmt)
        frmMsg.ShowMsg(lsData)

L0:
        On Error Resume Next
        Exit Sub

L1:
        ErrorProc("lblTitle_Click")
        Resume L0
    End Sub

    ' 確認新增
    Private Sub CmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOK.Click
        ' Saves by replacing: every stored MatOrder row for the date and batch is deleted, then
        ' one row is inserted per grid line. An insert that fails is only logged, and the final
        ' reload shows what was actually stored.
        On Error GoTo L1
        Dim I As Integer
        Dim lsMsg As String = "", lsOrder As String = ""
        Dim lsOrderNo As String = ""
        Dim uMatOrder As MATORDER

        ' An empty grid saves nothing and deletes nothing, so a saved batch cannot be removed by
        ' clearing the grid and saving; cmdReturn_Click does that.
        If fgTmp.Rows <= 1 Then
            lsMsg = _T("沒有資料") & "?"
            DisplblMsg(lblMsg, lsMsg)
            GoTo L0
        End If

        ' In batch mode a batch must be picked first, through lblOrderNo_Click.
        If mvShiftMatRpt = "Y" Then
            If txtOrderNo.Text = "" Then
                lsMsg = _T("需選取批次")
                frmMsg.ShowMsg(lsMsg)
                GoTo L0
            End If
        End If
        ' The form stays disabled during the save. L0 re-enables it on every exit path, errors
        ' included.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        DoEvents()
        lsOrderNo = txtOrderNo.Text
        DelMatOrder(msOrderDate, lsOrderNo)
        uMatOrder = New MATORDER
        ' Date and batch are set once, while the other fields of the same object are overwritten
        ' for each line; the RNo column is not written.
        uMatOrder.OrderDate = msOrderDate
        uMatOrder.OrderNo = lsOrderNo
        For I = 1 To fgTmp.Rows - 1
            uMatOrder.MatNO = fgTmp(I, FGTMP_MatNo)
            uMatOrder.MatName = fgTmp(I, FGTMP_MatName)
            uMatOrder.Remark = fgTmp(I, FGTMP_Remark)
            uMatOrder.Qty = fgTmp(I, FGTMP_Qty)
            uMatOrder.MatPrice = fgTmp(I, FGTMP_MatPrice)
            If Not uMatOrder.AddNew(goFC) Then
                lsMsg = _T("MatOrder新增失敗:") & uMatOrder.MatNO & "/" & uMatOrder.MatName
                WriteAPLog(App.EXEName, "CmdOK", lsMsg)
            End If
        Next I
        ClearWorkData()
        ' Reloading refreshes each line from the database, bringing in the stored RNo and the
        ' unit, description and category taken from MatList.
        DispMatOrder(msOrderDate, lsOrderNo)

L0:
        On Error Resume Next
        Me.Enabled = True
        Me.Cursor = Cursors.Default
        fgTmp.Focus()
        Exit Sub

L1:
        ErrorProc("CmdOK_Click")
        Resume L0
    End Sub

    ''' <summary>
    ''' When the user cancels the date picker or the picked value is not a date, the current date
    ''' stays. Otherwise the new date is formatted with gCalendar and shown on the button. The
    ''' date's lines for the current batch are then loaded, which discards any unsaved grid lines.
    ''' </summary>
    Private Sub cmdOPDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOrderDate.Click
        On Error GoTo L1
        Dim lsMsg As String = "", lsData As String = ""
        Dim lsDate As Object

        If Not frmDate.PickDate() Then
            On Error Resume Next
            fgTmp.Focus()
            Exit Sub
        End If
        lsDate = frmDate.DatePicked
        If IsDate(lsDate) Then
            msOrderDate = FormatFS(lsDate, gCalendar)
            cmdOrderDate.Text = _T("進貨日期") & ":" & vbCrLf & msOrderDate
        Else
            On Error Resume Next
            fgTmp.Focus()
            Exit Sub
        End If
        DispMatOrder(msOrderDate, txtOrderNo.Text)
L0:
        On Error Resume Next
        fgTmp.Focus()
        Exit Sub
L1:
        ErrorProc("cmdOPDate_Click")
        Resume L0
    End Sub

    ''' <summary>
    ''' Lists the distinct batches saved for the current date and loads the one picked. The list is
    ''' filtered by msOrderDate, so the picked date is always the current one. CalcTotal at L0 runs
    ''' whichever way the routine exits.
    ''' </summary>
    Private Sub cmdQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuery.Click
        On Error GoTo L1
        Dim lrsMatOrder As FitsRS
        Dim lsQuery As String = ""
        Dim lsOrderNo As String = "", lsOrderDate As String = ""
        Dim lsRemark As String = ""
        Dim lsInputTime As String
        Dim lsLine As String, I As Integer

        vSQL = "Select Distinct OrderDate, OrderNo From MatOrder "
        vSQL = vSQL & " Where OrderDate = " & goFC.QuotDate(msOrderDate)
        vSQL = vSQL & " Order By OrderDate, OrderNo "
        lrsMatOrder = goFC.Execute(vSQL)
        If lrsMatOrder.EOF Then GoTo L0

        If Not frmCombo.PickRST(lrsMatOrder, lsOrderDate, lsOrderNo, _T("日期"), _T("批次")) Then
            GoTo L0
        End If
        DispMatOrder(lsOrderDate, lsOrderNo)

L0:
        On Error Resume Next
        CalcTotal()
        Exit Sub

L1:
        ErrorProc("cmdQuery_Click")
        Resume L0
    End Sub

    ''' <summary>
    ''' Deletes every stored line of one date and batch and logs it. The result is True once the
    ''' delete ran without error, however many rows it removed.
    ''' </summary>
    Private Function DelMatOrder(ByVal psOrderDate As String, ByVal psOrderNo As String) As Boolean
        On Error GoTo L1
        Dim lsMsg As String = "", lsData As String = ""

        DelMatOrder = False
        vSQL = " Delete From MatOrder "
        vSQL = vSQL & " Where OrderDate = " & goFC.QuotDate(psOrderDate)
        vSQL = vSQL & "   And OrderNo = " & QuotStr(psOrderNo)
        goFC.Execute(vSQL)
        lsMsg = _T("刪除訂貨資料") & ":" & psOrderDate & "-" & psOrderNo
        WriteAPLog(App.EXEName, "DelMatOrder", lsMsg)
        DelMatOrder = True

L0:
        On Error Resume Next
        Exit Function

L1:
        ErrorProc("fmMatOrder_DelMatOrder")
        Resume L0
    End Function

    ''' <summary>
    ''' Needs a selected grid line and a confirmation. It then deletes the stored batch for the
    ''' current date and batch number, whatever lines the grid holds, and empties the grid.
    ''' </summary>
    Private Sub cmdReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReturn.Click
        On Error GoTo L1
        Dim lsMsg As String = ""
        Dim lsData As String = ""

        If fgTmp.Row < 1 Then
            GoTo L0
        End If
        lsMsg = _T("確定要刪除本批次資料:") & msOrderDate & "-" & txtOrderNo.Text & "?"
        If Not frmSure.ShowMsg(lsMsg) Then GoTo L0
        DelMatOrder(msOrderDate, txtOrderNo.Text)
        ClearWorkData()

L0:
        On Error Resume Next
        fgTmp.Focus()
        Exit Sub

L1:
        ErrorProc("cmdReturn_Click")
        Resume L0
    End Sub

    ''' <summary>
    ''' Only the grid is emptied; stored lines stay until the next save or delete.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        On Error GoTo L1
        Dim lsMsg As String = ""
        Dim lsData As String = ""

        ClearWorkData()

L0:
        On Error Resume Next
        Exit Sub

L1:
        ErrorProc("cmdClear_Click")
        Resume L0
    End Sub

    Private Sub cmdPrintOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error GoTo L1
        Dim lfmVSP As frmVSPBlank
        Dim lsMsg As String = "", lsData As String = "", lnPrinter As Object
        Dim lvItemName As Object, lvQty As Object, lvAmt As Object
        Dim I As Object

        ' The printer name comes from the AP7/KP/CPrinter setting. When a name is set and the user
        ' confirms, the preview is sent to that device; otherwise the default device is used.
        lnPrinter = GetSetting("AP7", "KP", "CPrinter", "")
        lfmVSP = New frmVSPBlank
        If lnPrinter <> "" Then
            lsMsg = _T("使用出單機") & ":" & lnPrinter & _T("列印") & "?"
            If frmSure.ShowMsg(lsMsg) Then lfmVSP.vsp.Device = lnPrinter
        End If
        Me.Cursor = Cursors.WaitCursor
        lfmVSP.vsp.Preview = True
        Dim lvFormat As Object, lvHeader As Object, lvLine As Object, lvTotalAmt As Object, lvTotalQty As Object
        Dim lvCount As Object = 0
        With lfmVSP.vsp
            .MarginLeft = 200
            .LineSpacing = 120
            .SpaceBefore = 70
            ' Pages wider than 5000 units print in two columns.
            If .PageWidth > 5000 Then .Columns = 2
            .StartDoc()
            ' "#" separates columns and ";" ends a row in the table strings below.
            .TableSep = "#;"
            .FontSize = 12
            .FontBold = True
            .TextAlign = TextAlignSettings.taCenterMiddle
            .Paragraph = "          << " & _T("訂  貨  單") & " >>"
            .CurrentY += 150
            .FontSize = 10
            .FontBold = False
            .Paragraph = _T("店別") & ": " & gStoreID
            .CurrentY += 100
            .Paragraph = _T("日期") & ": " & msOrderDate
            .CurrentY += 100
            .Paragraph = _T("批次") & ": " & txtOrderNo.Text
            .CurrentY += 100
            .TableBorder = TableBorderSettings.tbAll
            ' Each column spec holds an alignment sign and a width: "<" is left, "^" is center,
            ' ">" is right.
            lvFormat = "<2200#^500#>600#400;"
            lvHeader = _T("項目名稱") & "#" & _T("數") & "#" & _T("金額") & "#;"
            lvLine = lvHeader
            .AddTable(lvFormat, "", lvHeader)
            lvTotalQty = 0
            lvTotalAmt = 0
            For I = 1 To fgTmp.Rows - 1
                lvLine = ""
                lvLine = lvLine & lvItemName & "#"
                lvLine = lvLine & lvQty & "#"
                lvLine = lvLine & lvAmt & "#"
                lvLine = lvLine & ";"
                .AddTable(lvFormat, lvHeader, lvLine, " ", " ", True)
            Next I
            .FontSize = 10
            .FontBold = True
            .CurrentY += 200
            .TextAlign = TextAlignSettings.taCenterMiddle
            .Paragraph = _T("  總數量") & ": " & lvTotalQty
            .Paragraph = _T("  總金額") & ": " & lvTotalAmt
            .CurrentY += 200
            .Paragraph = _T("  簽  收") & ": __________"
            .EndDoc()
        End With
        Me.Cursor = Cursors.Default
        lfmVSP.ShowDialog()
L0:
        On Error Resume Next
        Me.Cursor = Cursors.Default
        fgTmp.Focus()
        Exit Sub
L1:
        ErrorProc("cmdPrintOut_Click")
        Resume L0
    End Sub

    ''' <summary>
    ''' Prints, for gOPDate rather than the order date, the MATIO lines whose MatioNo equals the
    ''' current batch number, ordered by RNo. When the configured printer is not installed, only a
    ''' message is shown.
    ''' </summary>
    Private Sub cmdPrintSOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        On Error GoTo L1
        Dim lrsTemp As FitsRS
        Dim lfmVSP As frmVSPBlank
        Dim lsMsg As String = "", lsData As String = "", lnPrinter As Object


        lnPrinter = GetSetting("AP7", "KP", "CPrinter", "")
        lfmVSP = New frmVSPBlank
        If Not lfmVSP.IsPrinterInstalled(lnPrinter) Then
            lsMsg = _T("帳單印表機未安裝:") & lnPrinter
            frmMsg.ShowMsg(lsMsg)
            GoTo L0
        Else
            lfmVSP.vsp.Device = lnPrinter
        End If
        lfmVSP.fvHeader = _T("進貨入庫明細表")
        lfmVSP.fvProgID = "BK0217"

        vSQL = " SELECT  *  "
        vSQL += " FROM MATIO "
        vSQL += " Where OPDate = " & goFC.QuotDate(gOPDate)
        vSQL += " And Mationo = " & QuotStr(txtOrderNo.Text)
        vSQL += "  Order By RNo "
        lrsTemp = goFC.Execute(vSQL)
        Dim llData As Object, lsRemark As Object, llAmt As Object

        llData = ""
        With lfmVSP.vsp
            .TableSep = "#;"
            .StartDoc()
            .CurrentY += 200
            .TextAlign = TextAlignSettings.taJustMiddle
            .FontSize = 11
            .Paragraph = _T("出入庫明細表")
            .CurrentY += 100
            .TextAlign = TextAlignSettings.taLeftTop
            .FontSize = 8
            .Paragraph = _T("  日期: ") & gOPDate
            .CurrentY += 200
            .LineSpacing = 120
            .TextAlign = TextAlignSettings.taJustMiddle
            ' Defines five right-aligned quantity columns after a 1400-wide name column, with the
            ' header row printed first in yellow.
            lsData = "<1400#>550#>550#>550#>550;"
            lsMsg = _T("品名#進貨#轉入#轉出#損耗;")
            llData = lsMsg
            .AddTable(lsData, "", llData, "", System.Drawing.Color.Yellow, False)
            llData = ""
            Do While Not lrsTemp.EOF
                llAmt = False
                If ValFS("" & lrsTemp("InQty")) <> 0 Then
                    llAmt = True
                End If
                If ValFS("" & lrsTemp("SInQty")) <> 0 Then
                    llAmt = True
                End If
                If ValFS("" & lrsTemp("SOutQty")) <> 0 Then
                    llAmt = True
                End If
                If ValFS("" & lrsTemp("ScrapQty")) <> 0 Then
                    llAmt = True
                End If
                ' llData is emptied after the header row, so the change-date line prints once,
                ' just before the first MATIO line. It does not print when there are no MATIO
                ' lines.
                If llData = "" Then
                    .Paragraph = _T("  異動日期: ") & gOPDate
                    .CurrentY += 200
                End If
                llData = ""
                llData = llData & lrsTemp("MatName") & "#"
                llData = llData & ValFS("" & lrsTemp("InQty")) & "#"
                llData = llData & ValFS("" & lrsTemp("SInQty")) & "#"
                llData = llData & ValFS("" & lrsTemp("SOutQty")) & "#"
                llData = llData & ValFS("" & lrsTemp("ScrapQty")) & ";"
                .AddTable(lsData, lsMsg, llData, System.Drawing.Color.Yellow, "", True)
                lsRemark = "" & lrsTemp("Remark")
                lrsTemp.MoveNext()
            Loop
            .EndDoc()
        End With

        lfmVSP.ShowDialog()
L0:
        On Error Resume Next
        Me.Cursor = Cursors.Default
        fgTmp.Focus()
        Exit Sub
L1:
        ErrorProc("cmdPrintSOut_Click")
        Resume L0
    End Sub

    ''' <summary>
    ''' Lowers the selected line's quantity by 1, and removes the line when it reaches zero or less.
    ''' For example, 1 removes the line, while 2.5 becomes 1.5.
    ''' </summary>
    Private Sub cmdQtyMinus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQtyMinus.Click
        On Error GoTo L1
        Dim lsQty As String, liRow As Integer, ldQty As Decimal

        If fgTmp.Row < 1 Then
            Exit Sub
        End If
        liRow = fgTmp.Row
        lsQty = CStr(fgTmp(liRow, FGTMP_Qty))
        ldQty = Val(lsQty)
        ldQty = ldQty - 1
        If ldQty <= 0 Then
            fgTmp.RemoveItem(liRow)
            CalcTotal()
        Else
            fgTmp(liRow, FGTMP_Qty) = ldQty
            CalcTotal()
        End If
L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("cmdQtyMinus_Click")
        Resume L0
    End Sub

    ''' <summary>
    ''' Raises the selected line's quantity by 1, with no upper limit.
    ''' </summary>
    Private Sub cmdQtyAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQtyAdd.Click
        On Error GoTo L1
        Dim lsQty As String, liRow As Integer
        Dim liNum As Decimal

        If fgTmp.Row < 1 Then
            Exit Sub
        End If
        liRow = fgTmp.Row
        lsQty = CStr(fgTmp(liRow, FGTMP_Qty))
        liNum = Val(lsQty)
        liNum = liNum + 1
        fgTmp(liRow, FGTMP_Qty) = liNum
        CalcTotal()
L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("cmdQtyAdd_Click")
        Resume L0
    End Sub

    ''' <summary>
    ''' The row is fixed before the keypad opens. Cancelling changes nothing. An entry of 0, or text
    ''' that Val reads as 0, removes the line; any other value, negative included, becomes the
    ''' quantity.
    ''' </summary>
    Private Sub cmdQty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQty.Click
        On Error GoTo L1
        Dim lsQty As String = "", liRow As Integer
        Dim liNum As Decimal

        If fgTmp.Row < 1 Then
            Exit Sub
        End If
        liRow = fgTmp.Row
        If Not frmNumKey.ShowInput(lsQty) Then
            Exit Sub
        End If
        liNum = Val(lsQty)
        If liNum = 0 Then
            fgTmp.RemoveItem(liRow)
            CalcTotal()
        Else
            fgTmp(liRow, FGTMP_Qty) = liNum
            CalcTotal()
        End If
L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("cmdQty_Click")
        Resume L0
    End Sub

    ''' <summary>
    ''' Sets the order remark column, which CmdOK saves, not the MatList description column.
    ''' Cancelling leaves the remark unchanged.
    ''' </summary>
    Private Sub cmdServType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdServType.Click
        On Error GoTo L1
        Dim lsData As String = "", lsWork As String = ""
        Dim lsRemark As String

        If fgTmp.Row < 1 Then
            GoTo L0
        End If
        If frmANumKey.ShowInput2(lsRemark, _T("請輸入備註")) = False Then
            GoTo L0
        End If
        fgTmp(fgTmp.Row, FGTMP_Remark) = lsRemark

L0:
        On Error Resume Next
        fgTmp.Focus()
        Exit Sub

L1:
        ErrorProc("cmdServType_Click")
        Resume L0
    End Sub


    ''' <summary>
    ''' Imports the items of chosen customer orders into the grid. It lists the PO_H orders whose
    ''' OrderType is not '1' and whose ship date is the picked date, adds PO_I lines for the
    ''' selected ones, and keeps the existing grid lines.
    ''' </summary>
    Private Sub cmdImportPO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImportPO.Click
        On Error GoTo L1
        Dim lrsList As FitsRS
        Dim lsTitle As String = "", lsData As String = "", lsOrderNo As String = ""
        Dim lsDate As String
        Dim lsWork As String = ""
        Dim I As Object

        If Not frmDate.PickDate() Then
            GoTo L0
        End If
        lsDate = frmDate.DatePicked
        ' The left join keeps orders that have no SHIPTERM code; their pickup method column is
        ' then empty.
        lsData = "Select orderno , custname, ShipDate , ShipTime , tel1 , payedamt , amt , c.Dscp from PO_H p"
        lsData = lsData & " left join xxcode c on ( upper(c.codetype) = 'SHIPTERM' and c.code = p.shipterm ) "
        lsData = lsData & " Where OrderType <> '1' "
        lsData = lsData & " And shipdate = " & goFC.QuotDate(lsDate)
        lsData = lsData & "   order by orderno, ShipTime "
        lsTitle = _T(" 訂單 編號 |客戶名稱|交貨日|時間|電話|訂金|金額|取貨方式")
        If Not frmSelect.PickList(lsData, lsTitle, _T("請選擇要轉入庫的訂單資料")) Then
            GoTo L0
        End If

        lsWork = ""
        Dim lnDocNo As Object
        ' Column 0 of each selected row is the order number, quoted with QuotStr. Picking A and B
        ' builds ",A,B" with each part quoted, and the leading comma is then cut off for the IN
        ' list.
        For I = 1 To frmSelect.fgList.Rows - 1
            If frmSelect.fgList.IsSelected(I) Then
                lnDocNo = frmSelect.fgList(I, 0)
                lsWork = lsWork & "," & QuotStr(lnDocNo)
            End If
        Next
        If lsWork <> "" Then
            lsWork = Mid(lsWork, 2)
        End If

        If lsWork = "" Then GoTo L0
        lsData = "Select * from PO_I "
        lsData = lsData & " Where OrderType <> '1' "
        If lsWork <> "" Then
            lsData = lsData & " and orderno in (" & lsWork & ")"
        End If
        lsData = lsData & "   order by OrderNo , ListNo "

        Dim lrsTemp As FitsRS
        lrsTemp = goFC.Execute(lsData)
        If lrsTemp.EOF Then
        Else
            Dim lsItemName As Object, lsItemType As Object, lsItemRemark As Object
            Dim lnItemPrice As Object, lnTypeNo As Object, lnItemQty As Object, lnRow As Object
            Dim lsRemark As Object, lsRemark2 As Object

            Do While Not lrsTemp.EOF
                lnTypeNo = ValFS("" & lrsTemp("TypeNo"))
                lnRow = fgTmp.Rows
                lsItemName = "" & lrsTemp("ItemName")

                lsItemType = "" & lrsTemp("ItemType")
                lnItemPrice = ValFS("" & lrsTemp("Price"))
                lnItemQty = ValFS("" & lrsTemp("Qty"))
                lsItemRemark = ValFS("" & lrsTemp("Amt"))
                lsRemark = ""
                lsRemark2 = "1"
                lnDocNo = "" & lrsTemp("OrderNo")
                ' AddItem with the row count puts the row number in the first column; the other
                ' columns are then set one by one.
                fgTmp.AddItem(lnRow)
                I = fgTmp.Rows - 1
                ' PO_I fields map onto the grid as follows. TypeNo goes to the type column,
                ' ItemName to the name, ItemType to the unit, Price to the price and Qty to the
                ' quantity. Amt goes to the order remark, the number is left empty, the
                ' description is set to "1", and RNo is "PO:" plus the order number.
                fgTmp(I, FGTMP_MatType) = lnTypeNo
                fgTmp(I, FGTMP_MatName) = lsItemName
                fgTmp(I, FGTMP_MatUnit) = lsItemType
                fgTmp(I, FGTMP_MatPrice) = lnItemPrice
                fgTmp(I, FGTMP_Qty) = lnItemQty
                fgTmp(I, FGTMP_Remark) = lsItemRemark
                fgTmp(I, FGTMP_MatNo) = lsRemark
                fgTmp(I, FGTMP_MatRemark) = lsRemark2
                fgTmp(I, FGTMP_RNo) = "PO:" & lnDocNo

                lrsTemp.MoveNext()
            Loop
        End If
L0:
        On Error Resume Next
        ' The last row is selected on every exit, cancelling included.
        fgTmp.Row = fgTmp.Rows - 1
        fgTmp.Focus()
        Exit Sub

L1:
        ErrorProc("cmdImportPO_Click")
        Resume L0
    End Sub

    ''' <summary>
    ''' Shows the current line's name and description in lblMsg; row 0 is the header and is ignored.
    ''' </summary>
    Private Sub fgTmp_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles fgTmp.AfterRowColChange
        On Error GoTo L1
        Dim lsMsg As String = ""
        Dim lsData As String = ""

        If fgTmp.Row < 1 Then
            Exit Sub
        End If
        lsMsg = fgTmp(fgTmp.Row, FGTMP_MatName) & "." & fgTmp(fgTmp.Row, FGTMP_MatRemark)
        DisplblMsg(lblMsg, lsMsg)

L0:
        On Error Resume Next
        Exit Sub

L1:
        ErrorProc("fgTmp_AfterRowColChange")
        Resume L0
    End Sub

    ''' <summary>
    ''' Sets the hidden price of the selected line from keypad input read with ValFS; CmdOK saves
    ''' that price. The total is not recalculated because it counts quantities only.
    ''' </summary>
    Private Sub cmdSetPrice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetPrice.Click
        On Error GoTo L1
        Dim lsMsg As String = "", lsPrice As String = ""

        If fgTmp.Row < 1 Then
            Exit Sub
        End If
        If frmNumKey.ShowInput(lsPrice, _T("請輸入單價")) = False Then
            Exit Sub
        End If
        fgTmp(fgTmp.Row, FGTMP_MatPrice) = ValFS(lsPrice)


L0:
        On Error Resume Next
        Exit Sub

L1:
        ErrorProc("cmdSetPrice_Click")
        Resume L0
    End Sub

    ''' <summary>
    ''' Writes every MATORDER line for msOrderDate, across all batches, to App.Path\..\DAT as
    ''' DDMO&lt;yyyyMMdd&gt;_&lt;store&gt;.txt, with gStoreID as the first column. It then uploads
    ''' the file through FitsFTP to the StoreDD folder. After a successful upload the local file is
    ''' renamed to .OK, replacing any earlier .OK file for that day.
    ''' </summary>
    Private Sub cmdSendHQ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSendHQ.Click
        On Error GoTo L1
        Dim lrsData As FitsRS
        Dim lsOrderDate As String
        Dim lsPath As String, lsTarget As String, lsOKFile As String
        Dim lsMsg As String
        Dim loFTP As FitsFTP
        Dim lsHQFile As String = ""
        Dim lvRtn As String = ""

        ' Hiding the button keeps it from being clicked again during the upload; L0 shows it again
        ' on every exit path.
        cmdSendHQ.Visible = False
        DoEvents()
        lsOrderDate = msOrderDate
        vSQL = "SELECT " & QuotStr(gStoreID) & " as StoreID, "
        vSQL = vSQL & " OrderDate, OrderNo, MatName,"
        vSQL = vSQL & " Qty , MatNo "
        vSQL = vSQL & " From MATORDER"
        vSQL = vSQL & " Where OrderDate = " & goFC.QuotDate(lsOrderDate)
        vSQL = vSQL & " ORDER BY RNo"
        lrsData = goFC.Execute(vSQL)
        lsPath = App.Path & "\..\DAT"
        If Not DirExists(lsPath) Then
            lsMsg = _T("資料夾不存在!") & vbCrLf
            lsMsg = lsMsg & lsPath
            frmSure.ShowMsg(lsMsg)
            GoTo L0
        End If
        lsHQFile = "DDMO" & FormatFS(lsOrderDate, "yyyyMMdd") & "_" & gStoreID & ".txt"
        lsTarget = lsPath & "\" & lsHQFile
        ' With no lines for the date, a file holding only the header line is still written and
        ' uploaded.
        If lrsData.EOF Then
            lsMsg = _T("沒有當日訂貨資料")
            DisplblMsg(lblMsg, lsMsg)
            WriteText("StoreID,OrderDate, OrderNo, MatName,Qty , MatNo", lsTarget)
        Else
            If Not lrsData.WriteToCSV(lsTarget) Then
                lsMsg = _T("分店訂貨資料檔產生失敗!")
                frmMsg.ShowMsg(lsMsg)
                GoTo L0
            End If
        End If
        ' The file is checked again after writing, so a write that reported success but left no
        ' file still stops before FTP.
        If Not FileExists(lsTarget) Then
            lsMsg = _T("產生分店訂貨上傳檔錯誤!") & vbCrLf
            lsMsg = lsMsg & lsHQFile
            frmMsg.ShowMsg(lsMsg)
            GoTo L0
        End If

        loFTP = New FitsFTP
        If Not loFTP.Open() Then
            lsMsg = _T("FTP登入失敗")
            frmMsg.ShowMsg(lsMsg)
            GoTo L0
        Else
            lsMsg = _T("FTP登入OK")
            If Not loFTP.ChDir("StoreDD") Then
                lsMsg = _T("CD上傳資料夾錯誤:") & "StoreDD"
                frmMsg.ShowMsg(lsMsg)
                GoTo L0
            Else
                lvRtn = ""
                ' PutFile may return its own message in lvRtn; when it returns none, a general FTP
                ' failure message is shown.
                If Not loFTP.PutFile(lsTarget, lsHQFile, lvRtn) Then
                    If lvRtn = "" Then lvRtn = _T("FTP失敗")
                    lsMsg = lvRtn
                    frmMsg.ShowMsg(lsMsg)
                    GoTo L0
                End If
                lsMsg = _T("訂貨檔上傳成功") & vbCrLf & lsTarget
                frmMsg.ShowMsg(lsMsg)
                lsHQFile = "DDMO" & FormatFS(lsOrderDate, "yyyyMMdd") & "_" & gStoreID & ".OK"
                lsOKFile = lsPath & "\" & lsHQFile
                If FileExists(lsOKFile) Then
                    Kill(lsOKFile)
                End If
                ' After the rename only the .OK file remains, which marks the day as sent. A
                ' failed upload leaves the .txt file in place.
                Rename(lsTarget, lsOKFile)
            End If
        End If
L0:
        On Error Resume Next
        ' Exits before the FTP object is created leave loFTP as Nothing, and the error from Close
        ' is then ignored under On Error Resume Next.
        loFTP.Close()
        loFTP = Nothing
        cmdSendHQ.Visible = True
        Exit Sub
L1:
        ErrorProc("cmdSendHQ_Click")
        Resume L0
    End Sub

    ''' <summary>
    ''' Any ShiftMatRpt value other than empty, not just "Y", allows picking a batch from the shift
    ''' table. The shift id becomes the batch number, and that batch's saved lines are loaded,
    ''' replacing the grid.
    ''' </summary>
    Private Sub lblOrderNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOrderNo.Click
        On Error GoTo L1
        Dim lsOrderNo As String = ""
        Dim lsShiftName As String = ""

        If mvShiftMatRpt = "" Then
            Exit Sub
        End If
        vSQL = "Select shiftid , shiftname from shift "
        vSQL = vSQL & " Where shiftid <> '' "
        vSQL = vSQL & " order by shiftid "
        If Not frmCombo.PickSQL(vSQL, lsOrderNo, lsShiftName, _T("批次"), _T("班別")) Then
            Exit Sub
        End If
        txtOrderNo.Text = lsOrderNo
        DispMatOrder(msOrderDate, txtOrderNo.Text)
L0:
        On Error Resume Next
        Exit Sub
L1:
        ErrorProc("lblOrderNo_Click")
        Resume L0
    End Sub
End Class
