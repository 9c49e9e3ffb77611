Imports System.IO

''' <summary>
''' Module-level procedures that import menu data files: price-change CSV files into MENUITEM, and
''' sectioned table files into MENUTYPE, MENUNOTE and MENUITEM. Both functions report a count
''' through pvProcMsg and return True only when the whole file has been read.
''' </summary>
Module bmMenuProc
    '處理變價檔
    Public Function ProcPCfile(ByVal pvPCFile As String, ByRef pvProcMsg As String) As Boolean
        ' Any runtime error jumps to Err_Handler and the function returns False. Such errors
        ' include a missing file, a data line with too few fields, or a failed query. Rows already
        ' written to the database stay written.
        On Error GoTo Err_Handler

        Dim vFncName As String = "bmMenuProc_ProcPCfile"
        Dim vMsg As String
        Dim R As FitsRS
        Dim vPCfileRS As System.IO.StreamReader
        Dim vMenuItem As MENUITEM
        Dim V() As String
        Dim vFldCnt As Integer
        Dim vStr As String
        Dim vLineCnt As Integer
        Dim vItemNo As Integer
        Dim vLine As String

        ProcPCfile = False     '傳回值

        Dim vPCFile As String
        vPCFile = pvPCFile

        '變價檔開檔
        vMsg = _T("處理變價檔:") & vPCFile
        WriteLog(vMsg)
        ' Encoding.Default reads the file in the system's ANSI code page, so the file must be
        ' saved in that code page for the Chinese item names to come through intact.
        vPCfileRS = New StreamReader(path:=vPCFile, encoding:=System.Text.Encoding.Default)

        Dim vLineCnt_Err As Integer
        Dim vChrNoLog As String
        Dim vProcItemCnt As Integer
        Dim vMsg_Err As String

        vChrNoLog = ""
        vMsg_Err = ""
        vItemNo = 0
        vLineCnt = 0
        vFldCnt = 0
        vLine = ""
        vStr = "MENUITEM"

        '檢查第一行是否檔頭欄位名稱
        vMsg = ""
        ' The first line must be a header starting with TypeNo,ItemNo,ItemName. Its field count
        ' becomes the width that every data line must match.
        vLine = vPCfileRS.ReadLine
        V = Split(vLine, ",")
        vFldCnt = UBound(V) + 1
        ' Or does not short-circuit, so V(1) and V(2) are always read. A header with fewer than
        ' three fields raises an error and ends in Err_Handler instead of this message.
        If V(0) <> "TypeNo" Or V(1) <> "ItemNo" Or V(2) <> "ItemName" Then
            vMsg = _T("變價檔第一行欄位名稱錯誤")
            WriteLog(vMsg)
            GoTo Exit_Handler
        End If

        ' One MENUITEM object is reused for every line. Fields that a line does not assign, such
        ' as RNo (set only on the update path) or ImgFile, keep the value from an earlier line.
        vMenuItem = New MENUITEM
        '讀取變價檔內容
        vLineCnt_Err = 0    '處理失敗
        vProcItemCnt = 0    '處理品項數  成功的
        Do While vPCfileRS.EndOfStream = False
            ' vLineCnt counts data lines only. Messages add 1 to report the physical file line:
            ' the first data line gives vLineCnt=1 and the message says Line:2.
            vLineCnt = vLineCnt + 1
            vChrNoLog = _T("資料行數:") & vLineCnt
            vLine = vPCfileRS.ReadLine
            V = Split(vLine, ",")
            ' A line whose comma count differs from the header is skipped and logged. A quoted
            ' value that contains a comma therefore also fails this check.
            If UBound(V) + 1 <> vFldCnt Then '欄位數不同時
                vMsg = _T("變價檔資料格式錯誤, Line:") & vLineCnt + 1
                WriteLog(vMsg)
                vMsg_Err = vMsg_Err & vMsg & vbCrLf
                GoTo NextLine
            End If

            ' Fields 0 to 12 are read by position, so the header must have at least 13 columns or
            ' this block raises an error.
            vMenuItem.TypeNo = V(0)
            ' Only type numbers below 10000 must already exist in MENUTYPE. Numbers of 10000 and
            ' above bypass this check.
            If ValFS(vMenuItem.TypeNo) < 10000 Then
                vSQL = "Select RNo FROM MENUTYPE "
                vSQL = vSQL & " WHERE TypeNo = @p0"

                R = goFC.ExecuteParams(vSQL, 0, vMenuItem.TypeNo)
                If R.EOF Then
                    vMsg = _T("變價檔項目類別無法對應, Line:") & vLineCnt + 1
                    WriteLog(vMsg)
                    vMsg_Err = vMsg_Err & vMsg & vbCrLf
                    GoTo NextLine
                End If
            End If

            vMenuItem.ItemNo = V(1)
            vMenuItem.ItemName = UnQuot(V(2))
            vMenuItem.ItemType = UnQuot(V(3))
            vMenuItem.Price1 = V(4)
            vMenuItem.Price2 = V(5)
            vMenuItem.Price3 = V(6)
            vMenuItem.KPtype = UnQuot(V(7))
            vMenuItem.OpenCode = UnQuot(V(8))
            vMenuItem.ItemCode = UnQuot(V(9))
            vMenuItem.Remark = UnQuot(V(10))
            vMenuItem.CtrlFlag = UnQuot(V(11))
            vMenuItem.AvailTime = UnQuot(V(12))

            ' For S1/SN lines, rows under type numbers above 10000 whose Remark equals this item's
            ' name are deleted first. The insert or update below then runs as for any other item.
            If vMenuItem.ItemType = "S1" Or vMenuItem.ItemType = "SN" Then  '先把策略類別(類別=S1,SN)銷號
                vSQL = "delete from menuitem "
                vSQL = vSQL + " where typeno > 10000 "
                vSQL = vSQL & "   and remark = " & QuotStr(vMenuItem.ItemName)
                goFC.Execute(vSQL)
            End If
            '若項目代號為零且為短類別的資料時
            If ValFS(vMenuItem.ItemNo) = 0 And ValFS(vMenuItem.TypeNo) < 10000 Then
                '先刪除已存在與類別不合的同一品名資料
                vSQL = "Delete FROM MENUITEM "
                vSQL = vSQL & " WHERE TypeNo = @p0"
                vSQL = vSQL & "   AND ItemName = " & QuotStr(vMenuItem.ItemName)
                goFC.ExecuteParams(vSQL, 0, vMenuItem.TypeNo)
                If gvCustApp = "TALNONOR" Then
                    vMsg = _T("刪除項目:") & vMenuItem.ItemCode & _T(", 品名:") & vMenuItem.ItemName & _T(", 類別代號:") & vMenuItem.TypeNo
                    WriteLog(vMsg)
                Else
                    vMsg = _T("刪除項目:") & vMenuItem.ItemName & _T(", 類別代號:") & vMenuItem.TypeNo
                    WriteLog(vMsg)
                End If

                vMsg_Err = vMsg_Err & vMsg & vbCrLf
            Else
                ' vFldCnt is fixed by the header, so either every line sets ImgFile from column 13
                ' or none does.
                If vFldCnt > 13 Then vMenuItem.ImgFile = UnQuot(V(13))
                '如果有項目代號時
                If gvCustApp = "TALNONOR" And vMenuItem.ItemCode <> "" Then
                    vSQL = "Select RNo, ItemNo FROM MENUITEM "
                    vSQL = vSQL & " WHERE ItemCode = " & QuotStr(vMenuItem.ItemCode)
                    R = goFC.Execute(vSQL)
                    If R.EOF Then
                        If Not vMenuItem.AddNew(goFC) Then
                            vMsg = _T("變價檔資料無法新增, Line:") & vLineCnt + 1
                            WriteLog(vMsg)
                            vMsg_Err = vMsg_Err & vMsg & vbCrLf
                            GoTo NextLine
                        End If
                    Else
                        '變價（除策略　S1、SN)   //2012/06/11項目代號固定
                        vSQL = "Update MenuItem Set ItemName = " & QuotStr(vMenuItem.ItemName)
                        vSQL = vSQL & " , Price1 = " & ValFS(vMenuItem.Price1)
                        vSQL = vSQL & " , Price2 = " & ValFS(vMenuItem.Price2)
                        vSQL = vSQL & " , Price3 = " & ValFS(vMenuItem.Price3)
                        vSQL = vSQL & " , UpdDate =  " & gGetDate
                        vSQL = vSQL & " WHERE ItemCode = " & QuotStr(vMenuItem.ItemCode)
                        goFC.Execute(vSQL)
                    End If
                Else
                    '檢查品名類別是否存在無項目代號
                    vSQL = "Select RNo, ItemNo FROM MENUITEM "
                    vSQL = vSQL & " WHERE TypeNo = @p0"
                    vSQL = vSQL & "   AND ItemName = " & QuotStr(vMenuItem.ItemName)
                    R = goFC.ExecuteParams(vSQL, 0, vMenuItem.TypeNo)
                    If R.EOF Then
                        '檢查項目代號是否存在無品名類別
                        vSQL = "Select RNo, ItemNo FROM MENUITEM "
                        vSQL = vSQL & " WHERE TypeNo = @p0"
                        vSQL = vSQL & "   AND ItemNo = " & QuotStr(vMenuItem.ItemNo)
                        R = goFC.ExecuteParams(vSQL, 0, vMenuItem.TypeNo)
                        If R.EOF Then
                        Else
                            '檢查如果最大項目代號
                            vSQL = "Select Max(ItemNo) as MaxNo FROM MENUITEM"
                            vSQL = vSQL & " WHERE TypeNo = @p0"
                            vSQL = vSQL & "   And ItemNo < 900 "
                            R = goFC.ExecuteParams(vSQL, 0, vMenuItem.TypeNo)
                            vItemNo = ValFS(R("MaxNo") & "") + 1
                            vMenuItem.ItemNo = vItemNo
                        End If
                        If vMenuItem.AddNew(goFC) = False Then
                            vMsg = _T("變價檔資料無法新增, Line:") & vLineCnt + 1
                            WriteLog(vMsg)
                            vMsg_Err = vMsg_Err & vMsg & vbCrLf
                            GoTo NextLine
                        End If
                    Else
                        ' RNo from the matched row identifies which record Update changes.
                        vMenuItem.RNo = R("RNo") & ""
                        '不是策略菜單項目代號剛開始是900
                        If ValFS(vMenuItem.ItemNo) < 900 Then vMenuItem.ItemNo = ValFS(R("ItemNo") & "")
                        If vMenuItem.Update(goFC) = False Then
                            vMsg = _T("變價檔資料無法更新, Line:") & vLineCnt + 1
                            WriteLog(vMsg)
                            vMsg_Err = vMsg_Err & vMsg & vbCrLf
                            GoTo NextLine
                        End If
                    End If
                End If
                ' Only lines that reached an insert or update are counted here. Skipped lines and
                ' delete requests are not.
                vProcItemCnt = vProcItemCnt + 1
                If gvCustApp = "TALNONOR" Then
                    vMsg = _T("變價項目:") & vMenuItem.ItemCode & _T(", 品名:") & vMenuItem.ItemName & _T(", 類別代號:") & vMenuItem.TypeNo
                    WriteLog(vMsg)
                Else
                    vMsg = _T("變價項目:") & vMenuItem.ItemName & _T(", 類別代號:") & vMenuItem.TypeNo
                    WriteLog(vMsg)
                End If

                vMsg_Err = vMsg_Err & vMsg & vbCrLf
            End If
' Every per-line failure jumps here, so one bad line never stops the rest of the file.
NextLine:
        Loop
        vMsg = _T("異動品項數: ") & vProcItemCnt
        pvProcMsg = vMsg
        ProcPCfile = True

Exit_Handler:
        ' Errors are ignored from here on. If the StreamReader was never created, Close fails
        ' silently instead of re-entering Err_Handler.
        On Error Resume Next
        vPCfileRS.Close()
        Exit Function

Err_Handler:
        ErrorProc(vFncName & ":" & vStr)
        ' Resume clears the error state and runs the cleanup at Exit_Handler, leaving the return
        ' value False.
        Resume Exit_Handler
        Resume Next
    End Function

    '處理類別更新檔 終端機 對應 (tc)
    Public Function ProcTCfile(ByVal pvTCFile As String, ByRef pvProcMsg As String) As Boolean
        On Error GoTo Err_Handler

        Dim vTypeRowCount As Integer    '處理資料筆數
        Dim vFncName As String = "bmMenuProc_ProcTCfile"
        Dim vMsg As String

        Dim vTCfileRS As System.IO.StreamReader
        Dim V() As String
        Dim vI As Integer
        Dim vFldCnt As Integer

        Dim vTCFile As String

        Dim vTypeName As String 'Delete
        Dim vTypeno As String   'Delete
        Dim vRemark As String   '銷號
        Dim vItemType As String

        Dim vTName As String

        Dim vFieldNames As String
        Dim vParamNames As String
        Dim vFLine As String
        Dim vLineCnt As Integer

        Dim vFld_ItemName As Integer    '欄位指標 Delete
        Dim vFld_ItemType As Integer    '欄位指標 銷號
        Dim vFld_TypeNo As Integer      '欄位指標 Delete
        Dim vFld_CtrlFlag As Integer    '欄位指標 Delete
        Dim vFld_TypeName As Integer    '欄位指標 Delete
        Dim vValues() As String         '新增資料的值

        ProcTCfile = False

        vTCFile = pvTCFile
        vMsg = _T("處理類別更新檔:") & vTCFile
        WriteLog(vMsg)

        vTCfileRS = New StreamReader(path:=vTCFile, encoding:=System.Text.Encoding.Default)

        vTypeRowCount = 0
        vTName = ""
        vFieldNames = ""
        vParamNames = ""

        vLineCnt = 0
        ' The file may hold several sections. Each section starts with a TABLECSV line naming the
        ' table, followed by a header line of column names and then the data lines.
        Do While vTCfileRS.EndOfStream = False
            vFLine = vTCfileRS.ReadLine
            vLineCnt = vLineCnt + 1
            '若是來源語法更改所軋出的檔頭的話.則另取資料
            If LeftFS(vFLine, 8) = "TABLECSV" Then
                ' The table name is taken from the tenth character onward, so "TABLECSV MENUTYPE"
                ' or "TABLECSV,MENUTYPE" both give MENUTYPE.
                vTName = UCase(Mid(vFLine, 10))
                vFLine = vTCfileRS.ReadLine
                vLineCnt = vLineCnt + 1
                ' Column indexes are reset to -1 for each section, so a section lacking a column
                ' cannot use an index from the previous one.
                vFld_TypeNo = -1
                vFld_CtrlFlag = -1
                vFld_TypeName = -1
                vFld_ItemName = -1
                vFld_ItemType = -1

                V = Split(vFLine, ",")
                For vI = 0 To UBound(V)
                    ' In a MENUTYPE section the CTRLFLAG column is left out of the INSERT column
                    ' list. The value loop below skips the same index, so the columns and
                    ' parameters stay aligned.
                    If Trim(vTName) = "MENUTYPE" Then
                        Select Case UCase(V(vI))
                            Case "TYPENO"
                                vFld_TypeNo = vI
                            Case "TYPENAME"
                                vFld_TypeName = vI 'Delete的時候才使用
                            Case "CTRLFLAG"
                                vFld_CtrlFlag = vI
                                GoTo NextFld
                        End Select
                    End If

                    If Trim(vTName) = "MENUITEM" Then
                        Select Case UCase(V(vI))
                            Case "ITEMNAME"
                                vFld_ItemName = vI  'Delete的時候才使用
                            Case "ITEMTYPE"
                                vFld_ItemType = vI  '銷號
                        End Select
                    End If
                    If vI = 0 Then
                        vFieldNames = QuotName(V(0))
                    Else
                        vFieldNames = vFieldNames & "," & QuotName(V(vI))
                    End If
NextFld:
                Next
                ' After the header, the first data line is read here so that it falls through to
                ' the row handling below.
                vFLine = vTCfileRS.ReadLine
                vLineCnt = vLineCnt + 1
            End If

            V = Split(vFLine, ",")

            '處理檔頭不同的桌號問題
            If vTName = "MENUTYPE" Then
                ' A MENUTYPE section without a TYPENO column stops the whole import and returns
                ' False. Earlier sections remain applied.
                If vFld_TypeNo = -1 Then
                    vMsg = _T("類別更新檔欄位名稱錯誤")
                    WriteAPLog(App.EXEName, _T("變價作業"), vMsg)
                    GoTo Exit_Handler
                End If

                vTypeRowCount = vTypeRowCount + 1

                vTypeno = V(vFld_TypeNo)
                If vFld_TypeName > -1 Then
                    vTypeName = UCase(UnQuot(V(vFld_TypeName)))
                Else
                    vTypeName = ""
                End If

                ' Every MENUTYPE row first removes the type together with its notes and items, so
                ' the insert that follows replaces the type entirely.
                vSQL = "Delete from menutype where typeno = @p0"
                goFC.ExecuteParams(vSQL, 0, SQLValue(vTypeno))
                vSQL = "Delete from menunote where typeno = @p0"
                goFC.ExecuteParams(vSQL, 0, SQLValue(vTypeno))  '關聯備註檔
                vSQL = "Delete from menuitem where typeno = @p0"
                goFC.ExecuteParams(vSQL, 0, SQLValue(vTypeno))  '關聯項目檔

                ' A type name of *DELETE* (in any case) turns the row into a pure delete: the
                ' cascade above runs and nothing is inserted.
                If vTypeName = "*DELETE*" Then
                    GoTo NextLine
                End If
            End If

            '新增資料
            ReDim vValues(UBound(V))
            For vI = 0 To UBound(V)
                If Trim(vTName) = "MENUTYPE" Then
                    Select Case vI
                        Case vFld_CtrlFlag
                            GoTo Nextvi
                    End Select
                End If

                ' An empty field is replaced by the text NULL before SQLValue converts it.
                If Len(V(vI)) < 1 Then
                    V(vI) = "NULL"
                End If

                '在{}內的字串...換成單引號...只須處理此...傳來的單引號
                If LeftFS(V(vI), 1) = "#" Then
                    V(vI) = Replace(V(vI), "#", "'")
                End If
                vValues(vI) = SQLValue(V(vI))

                ' Parameter names use the column index, so with CTRLFLAG at index 2 the list is
                ' @p0,@p1,@p3. The list is rebuilt for every data line.
                If vI = 0 Then
                    vParamNames = "@p0"
                Else
                    vParamNames = vParamNames & ",@p" & vI
                End If
NextVI:
            Next

            vItemType = ""
            If vFld_ItemType > -1 Then vItemType = UnQuot(V(vFld_ItemType))

            ' S1/SN rows need an ITEMNAME column. The converted name is used to delete rows above
            ' type 10000 whose Remark matches, before the row is inserted.
            If vItemType = "S1" Or vItemType = "SN" Then
                vRemark = vValues(vFld_ItemName)

                vSQL = "Delete from menuitem where typeno > 10000 "
                vSQL = vSQL & " and remark = @p0"

                goFC.ExecuteParams(vSQL, 0, vRemark)
                ' DoEvents lets the application process pending window messages between rows of a
                ' long import.
                DoEvents()
            End If

            ' The row goes into the table named by the current TABLECSV section, using the column
            ' list built from that section's header.
            vSQL = "INSERT INTO " & QuotName(vTName)
            vSQL = vSQL & " ( " & vFieldNames & " ) "
            vSQL = vSQL & " Values ( " & vParamNames & " ) "

            goFC.ExecuteParams(vSQL, 0, vValues)

NextLine:
        Loop

        ' Only MENUTYPE rows are counted, including *DELETE* rows. Rows of other tables are
        ' inserted but not counted.
        vMsg = _T("異動類別數: ") & vTypeRowCount
        pvProcMsg = vMsg
        ProcTCfile = True

Exit_Handler:
        On Error Resume Next

        vTCfileRS.Close()
        Exit Function

Err_Handler:
        ' The error is saved under this function's name before cleanup runs, and the function
        ' returns False.
        ErrorSave(vFncName, "")
        Resume Exit_Handler
        Resume Next
    End Function

End Module
