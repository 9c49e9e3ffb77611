Imports System.Windows.Forms.DialogResult
Imports System.Runtime.InteropServices

Partial Public Class fmAPSendHQ
    Inherits System.Windows.Forms.Form

#Region " Main Method "
    '------------------------------------------------------
    '   SendPOFile
    '   Put the PO*.Txt to HQ
    '------------------------------------------------------
    Private Sub SendPOFile(ByVal psPODir As String)
        ' Any runtime error jumps to ErrorHandler, which logs through ErrorProc and resumes at L0,
        ' so the FTP connection is closed on every exit taken after it is opened.
        On Error GoTo ErrorHandler
        Dim lsMsg As String = ""
        Dim loFtp As FitsFTP
        Dim loFileList As List(Of String)
        Dim lsUploadFile As String
        Dim lsLogFile As String
        Dim lvLogDir As Object
        Dim lsPOFile As String
        Dim lsFTPHostIP As String, lsFtpUserName As String
        Dim lsFtpUserPasswd As String
        Dim lsDir As String = ""
        Dim lsFtpDirUpload As String
        Dim lsPassiveMode As String
        Dim liI As Integer


        lsDir = psPODir

        ' An empty directory argument, or one that does not exist, is only written to the log; no
        ' FTP connection is opened and nothing is uploaded.
        If lsDir = "" Then
            lsMsg = _T("目錄錯誤", "") & lsDir
            WriteLog(lsMsg)
            Exit Sub
        End If

        If DirExists(lsDir) = False Then
            lsMsg = _T("目錄錯誤", "") & lsDir
            WriteLog(lsMsg)
            Exit Sub
        End If
        ' Under Mono, files move only by full path (see cmdExec_Click).
        lsDir = IO.Path.GetFullPath(lsDir)

        ' Only bare file names are collected: all PO*.txt files first, then all PT*.txt files,
        ' each group in the order GetFiles returns them.
        loFileList = New List(Of String)
        Dim loDirInfo As New System.IO.DirectoryInfo(lsDir)
        Dim loFileInfo As IO.FileInfo
        For Each loFileInfo In loDirInfo.GetFiles("PO*.txt")
            loFileList.Add(loFileInfo.Name)
        Next
        For Each loFileInfo In loDirInfo.GetFiles("PT*.txt")
            loFileList.Add(loFileInfo.Name)
        Next
        ' Host, user name, password and remote folder come from the settings store; the password
        ' and remote folder may be empty, but host and user name are checked next.
        lsFTPHostIP = GetSetting("BKSENDBHQ", "FTP", "FtpHostIP", "")
        lsFtpUserName = GetSetting("BKSENDBHQ", "FTP", "FtpUserName", "")
        lsFtpUserPasswd = GetSetting("BKSENDBHQ", "FTP", "FtpPassword", "")
        lsFtpDirUpload = GetSetting("BKSENDBHQ", "FTP", "SendDir", "")
        lsPassiveMode = GetSetting("BK3", "BKSendBHQ", "chkPassiveMode", "")

        ' A missing host or user name is shown to the operator rather than only logged, and the
        ' sub exits before any connection is attempted.
        If lsFTPHostIP = "" Then
            lsMsg = _T("沒有設定訂單上傳主機", "")
            frmMsg.ShowMsg(lsMsg, "", False)
            Exit Sub
        End If

        If lsFtpUserName = "" Then
            lsMsg = _T("沒有設定訂單上傳帳號", "")
            frmMsg.ShowMsg(lsMsg, "", False)
            Exit Sub
        End If


        ' If Open raises, the handler runs and L0 still calls Close under Resume Next.
        loFtp = New FitsFTP(lsFTPHostIP, lsFtpUserName, lsFtpUserPasswd, "", "")
        loFtp.Open()
        lsMsg = _T("FTP連線OK", "")
        Call DisplblMsg(lblMsg, lsMsg, 0)
        ' With an empty SendDir setting, files go to whatever folder the FTP login starts in.
        If lsFtpDirUpload <> "" Then
            loFtp.ChDir(lsFtpDirUpload)
        End If

        ' The folder that receives sent files is chosen in three steps: the LOG folder built from
        ' GetPath of the PO directory, then LOG one level above the application path, then the
        ' application path itself; each fallback is logged.
        lvLogDir = GetPath(lsDir) & "\LOG"
        If Not DirExists(lvLogDir) Then
            lsMsg = _T("LOG資料夾錯務:", "") & lvLogDir
            WriteLog(lsMsg)
            lvLogDir = App.Path & "\..\LOG"
        End If
        If Not DirExists(lvLogDir) Then
            lsMsg = _T("LOG資料夾錯務2:", "") & lvLogDir
            WriteLog(lsMsg)
            lvLogDir = App.Path
        End If
        ' Each file is uploaded under its own name and then moved into the log folder, so a
        ' successful upload is not sent again on the next run.
        For liI = 0 To loFileList.Count - 1
            lsPOFile = loFileList.Item(liI)
            lsUploadFile = AddBackslash(lsDir, "\") & lsPOFile
            lsLogFile = AddBackslash(lvLogDir, "\") & lsPOFile
            ' PutFile may write into lsMsg, but that text is replaced right after by the success
            ' or failure message.
            If loFtp.PutFile(lsDir & "\" & lsPOFile, lsPOFile, lsMsg) = False Then
                lsMsg = _T("上傳失敗", "") & lsUploadFile & "[" & GetComputerName() & "]"
                WriteLog(lsMsg)
                ' A file that failed stays in the folder, to be sent again next time.
                Continue For
            Else
                lsMsg = _T("上傳OK", "") & lsUploadFile & "[" & GetComputerName() & "]"
                WriteLog(lsMsg)
            End If
            ' File.Move throws when the target already exists, so an older file of the same name
            ' in the log folder is deleted first.
            If FileExists(lsLogFile) Then
                System.IO.File.Delete(lsLogFile)
            End If
            If FileExists(lsUploadFile) Then
                System.IO.File.Move(lsUploadFile, lsLogFile)
            End If

        Next

' L0 is the shared exit; Resume Next lets Close be skipped harmlessly when loFtp was never
' created.
L0:
        On Error Resume Next
        loFtp.Close()
        Exit Sub
ErrorHandler:
        Call ErrorProc("SendPOFile")
        Resume L0
        Resume Next
    End Sub

    ''' <summary>
    ''' Reloads whole tables from the text files listed in the fgGetList grid, with each table
    ''' deleted and refilled inside its own transaction.
    ''' </summary>
    Private Sub cmdLoadMenu_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles cmdLoadMenu.Click
        On Error GoTo ErrorHandler

        Dim lsMsg As String = "", lsFileNameNoExt As String = ""
        Dim liSuccess As Integer, liFailure As Integer, liI As Integer
        Dim lsFileName As String

        ' vbDefaultButton2 makes No the default, so pressing Enter cancels the whole reload.
        lsMsg = _T("確定要進行MENU更新嗎?", "")
        If MsgBox(lsMsg, vbQuestion + vbDefaultButton2 + vbYesNo) = vbNo Then
            GoTo L1
        End If

        ' Row 0 of the grid is skipped; column 0 holds a file name that is resolved against the
        ' folder in txtDir.
        For liI = 1 To fgGetList.Rows - 1
            lsFileName = txtDir.Text & "\" & fgGetList(liI, 0)
            lsFileNameNoExt = GetFileNameNoExt(fgGetList(liI, 0))
            liSuccess = 0 : liFailure = 0
            If FileExists(lsFileName) Then
                ' The file name without its extension is used directly as the table name, so only
                ' the seven names listed here are loaded; any other file, or a listed file that no
                ' longer exists, is skipped.
                Select Case lsFileNameNoExt
                    Case "MENUTYPE", "MENUITEM", "MENUNOTE", "XXCODE", "XXCODETYPE"
                    Case "RPTTIMESET", "SHIFT"
                    Case Else: Continue For
                End Select
            Else
                Continue For
            End If
            ' The delete and the load share one transaction, so a load that fails leaves the table
            ' as it was before the delete.
            FitsDB.goFC.BeginTrans()
            vSQL = "DELETE FROM " & lsFileNameNoExt
            FitsDB.goFC.Execute(vSQL, vRecAffected)
            lsMsg = lsFileNameNoExt & _T(" 清除筆數: ", "") & vRecAffected
            Call DisplblMsg(lblMsg, lsMsg, 0)
            ' LoadText2DB reports its row counts back through liSuccess and liFailure, which are
            ' reset to zero for every file.
            If LoadText2DB(lsFileName, lsFileNameNoExt, gCnt, liSuccess, liFailure) Then
                FitsDB.goFC.CommitTrans()
                lsMsg = lsFileNameNoExt & "" & _T("載入", "") & liSuccess & _T("筆資料OK.", "")
                Call DisplblMsg(lblMsg, lsMsg, 0)
            Else
                ' The table keeps the rows it had.
                FitsDB.goFC.RollbackTrans()
                ' Here liSuccess is the number of rows loaded before the failure; for example, 120
                ' means row 121 failed.
                lsMsg = lsFileNameNoExt & "" & _T("載入第", "") & liSuccess & _T("筆後失敗", "")
                Call DisplblMsg(lblMsg, lsMsg, 0)
            End If

        Next

' Reached after the loop, on cancel and after an error; when an error interrupts a table, this
' rollback undoes that table's delete, and when no transaction is open, any error from the call is
' ignored.
L1:     On Error Resume Next
        FitsDB.goFC.RollbackTrans()
        Exit Sub
ErrorHandler:
        Call ErrorProc("cmdLoadMenu_Click")
        Resume L1
        Resume Next
    End Sub

    '-------------------------------------------------------------------------------------
    '   cmdDownLoadPO_Click
    '   download PO from HQ to the local database
    '--------------------------------------------------------------------------------------
    Private Sub cmdDownLoadPO_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles cmdDownLoadPO.Click
        ' The button is hidden for the whole run and shown again at L0, so DoEvents cannot start a
        ' second download while one is in progress.
        On Error GoTo ErrorHandler

        Dim lsDbConnStr As String
        Dim loRMDB As RMDB
        Dim loRs As FitsRS, loRs2 As FitsRS
        Dim loPO_H As PO_H
        Dim loPO_I As PO_I

        Dim lsMsg As String = ""
        Dim lsHostIP As String, lsShipTerm As String
        Dim lsDate As String, lsDateY As String
        Dim liCnt As Integer
        Dim lsOrderList As String


        lsHostIP = Trim(GetSetting("BKSendBHQ", "FTP", "FtpHostIP", ""))
        lsDate = gOPDate
        cmdDownLoadPO.Visible = False
        DoEvents()

        If lsHostIP = "" Then
            lsMsg = _T("未設定總部IP", "")
            frmMsg.ShowMsg(lsMsg, "", False)
            GoTo L0
        End If

        lsShipTerm = ""

        ' The store's ship term is the Code of the first ShipTerm row whose Dscp contains gStoreID
        ' as a substring; for example, ID A01 matches a Dscp of "A01,A02".
        vSQL = "Select * From xxCode Where CodeType = 'ShipTerm' "
        vSQL = vSQL & " And Dscp Like " & QuotStr("%" & gStoreID & "%", False)
        loRs = FitsDB.goFC.Execute(vSQL, 0)

        If Not loRs.EOF Then
            lsShipTerm = loRs("Code") & ""
        End If

        '   message for storeID 
        If lsShipTerm = "" Then
            lsMsg = _T("未設定ShipTerm代碼(本店訂單交貨方式)!", "")
            frmMsg.ShowMsg(lsMsg, "", False)
            GoTo L0
        End If

        ' Connects to the database on port 3504 of the same host used for FTP uploads.
        lsDbConnStr = "host=" & lsHostIP & ";Port=3504;" & "UserID=idsa;Password=YOUR_PASSWORD;"
        loRMDB = New RMDB(lsDbConnStr)
        ' A failed Open ends the download without any message from this method.
        If loRMDB.Open("", 0) = False Then
            GoTo L0
        End If

        ' Fetches orders from other stores for the operating date and this store's ship term,
        ' excluding order type '1'.
        vSQL = "Select * from po_h "
        vSQL = vSQL & " where shipdate = " & QuotDate(lsDate, "")
        vSQL = vSQL & " and ordertype <> '1' "
        vSQL = vSQL & " and shipterm = " & QuotStr(lsShipTerm, False)
        vSQL = vSQL & " and storeid <> " & QuotStr(gStoreID, False)
        loRs = loRMDB.Execute(vSQL, 0)

        If loRs.EOF Then
            GoTo L0
        End If

        liCnt = 0
        lsOrderList = ""
        Do While Not loRs.EOF
            loPO_H = New PO_H(loRs)
            lsOrderList = lsOrderList & loPO_H.OrderNo & vbCrLf
            vSQL = "Select OrderNo From PO_H Where OrderNo = " & QuotStr(loPO_H.OrderNo, False)
            loRs2 = FitsDB.goFC.Execute(vSQL, 0)
            ' If the order already exists locally, it is kept when HQ's UpdDate is empty or the
            ' literal "NULL"; otherwise its local header and items are deleted and then copied
            ' again from HQ.
            If Not loRs2.EOF Then
                If loPO_H.UpdDate = "" OrElse loPO_H.UpdDate = "NULL" Then
                    '   do not delete 
                    lsMsg = _T("接收訂單", "") & ":" & loPO_H.OrderNo & _T("已在資料庫.", "")
                    ' MoveNext must come before Continue Do, or the loop would read the same row
                    ' forever.
                    loRs.MoveNext() : Continue Do
                Else
                    '   delete it .. 
                    vSQL = "Delete From PO_H Where OrderNo = " & QuotStr(loPO_H.OrderNo, False)
                    FitsDB.goFC.Execute(vSQL, 0)
                    DoEvents()
                    vSQL = "Delete From PO_I Where OrderNo = " & QuotStr(loPO_H.OrderNo, False)
                    FitsDB.goFC.Execute(vSQL, 0)
                    DoEvents()
                End If
            End If
            ' A failed header insert stops the whole download at this order; orders handled before
            ' it remain, because no transaction wraps these deletes and inserts.
            If loPO_H.AddNew(FitsDB.goFC) = False Then
                '   insert the po_header error 
                lsMsg = _T("新增訂單主檔錯誤:", "") & loPO_H.OrderNo
                WriteAPLog(App.EXEName, _T("訂單下載", ""), lsMsg, Nothing)
                GoTo L0
            End If

            lsMsg = "接收訂單:" & loPO_H.OrderNo
            Call WriteAPLog(App.EXEName, _T("訂單下載", ""), lsMsg, Nothing)
            liCnt = liCnt + 1
            '   get po_i info 
            '   insert the po_i 
            vSQL = "select * from po_i where OrderNo = " & QuotStr(loPO_H.OrderNo, False)
            ' Items are copied from HQ by order number; the result of each item insert is not
            ' checked, so a failed item does not stop the loop.
            loRs2 = loRMDB.Execute(vSQL, 0)
            Do While Not loRs2.EOF
                loPO_I = New PO_I(loRs2)
                loPO_I.AddNew(FitsDB.goFC)
                loRs2.MoveNext()
            Loop
            loRs.MoveNext()
        Loop

        ' lsOrderList gets every fetched order, including ones skipped as already present, while
        ' liCnt counts only inserted orders; for example, 3 fetched with 1 skipped shows a count
        ' of 2 above 3 order numbers.
        lsMsg = _T("接收訂單張數", "") & ":" & liCnt
        If liCnt > 0 Then
            lsMsg = lsMsg & vbCrLf & lsOrderList
            frmMsg.ShowMsg(lsMsg, "", False)
        End If


        ' Second pass: this store's own orders that HQ marks with the shipped status, for the
        ' operating date or for yesterday, where yesterday is taken from the system clock rather
        ' than from gOPDate.
        lsDateY = Microsoft.VisualBasic.Strings.Format(DateAdd("d", -1, Now), "yyyy/MM/dd")
        vSQL = "Select  orderno  from po_h "
        vSQL = vSQL & " where ( shipdate = " & QuotDate(lsDate, "")
        vSQL = vSQL & "    or shipdate = " & QuotDate(lsDateY, "") & " ) "
        vSQL = vSQL & " and Status = " & QuotStr(_T("已出貨", ""), False)
        vSQL = vSQL & " and ordertype <> '1' "
        vSQL = vSQL & " and storeid = " & QuotStr(gStoreID, False)
        loRs = loRMDB.Execute(vSQL, 0)

        ' Each matching local order gets the same status and UpdUserID BKTCPSrv, unless its local
        ' status is already the picked-up value.
        Do While Not loRs.EOF
            vSQL = " Update po_h set Status =  " & QuotStr(_T("已出貨", ""), False)
            vSQL = vSQL & " , UpdUserID = " & QuotStr("BKTCPSrv", False)
            vSQL = vSQL & " where orderno = " & QuotStr(loRs("orderno") & "", False)
            vSQL = vSQL & " and storeid = " & QuotStr(gStoreID, False)
            vSQL = vSQL & " and Status <>  " & QuotStr(_T("已取貨", ""), False)
            FitsDB.goFC.Execute(vSQL, 0)
            lsMsg = _T("更新訂單為已出貨", "") & ":" & loRs("orderno")
            Call WriteAPLog(App.EXEName, _T("訂單下載", ""), lsMsg, Nothing)
            loRs.MoveNext()
        Loop

' Close is skipped harmlessly under Resume Next when loRMDB was never created, and the button is
' restored on every path.
L0:
        On Error Resume Next
        loRMDB.Close()
        cmdDownLoadPO.Visible = True
        Exit Sub

ErrorHandler:
        Call ErrorProc("cmdDownLoadPO_Click")
        Resume L0
        Resume Next
    End Sub

    '----------------------------------------------------------------------
    '   CanUpdateData 
    '   Check the current date time > last update date time 
    '   Return : True - Can update 
    '            False - can not update. 
    '-----------------------------------------------------------------------
    Public Function CanUpdateData(ByVal pvFileName As String, _
                                  ByRef pvFileDate As String) As Boolean

        ' Returns True when the file exists and either has no FILEDATE line, no stored
        ' LastFileDate, or a FILEDATE value greater than the stored one.
        On Error GoTo ErrorHandler
        Dim lsTmp As Object
        Dim loTxtStream As System.IO.StreamReader
        Dim lsLastFileDate As String

        CanUpdateData = False
        ' A missing file returns False, and pvFileDate is left unchanged.
        If FileExists(pvFileName) = False Then
            GoTo L0
        End If


        lsLastFileDate = ""
        loTxtStream = New System.IO.StreamReader(pvFileName, System.Text.Encoding.Default)
        Do While loTxtStream.EndOfStream = False
            lsTmp = loTxtStream.ReadLine
            If LeftFS(lsTmp, 8) = "FILEDATE" Then
                ' The date starts at character 10, after "FILEDATE" and one separator character;
                ' for example, "FILEDATE=abc" gives "abc".
                pvFileDate = Mid(lsTmp, 10)
                '   compare with the last option file date time 
                If GetParamValue("LastFileDate", lsLastFileDate, Nothing) = False Then
                    lsLastFileDate = ""
                End If
                If lsLastFileDate <> "" Then
                    ' This is a string comparison, so dates order correctly only when both use the
                    ' same fixed-width, largest-unit-first format; an equal date also returns
                    ' False.
                    If lsLastFileDate >= pvFileDate Then
                        GoTo L0
                    End If
                End If
                ' Only the first FILEDATE line is used; a file without one falls through to True
                ' and leaves pvFileDate unchanged.
                Exit Do
            End If

        Loop
        CanUpdateData = True

' Under Resume Next, Close is harmless on the early exit where the stream was never opened.
L0:     On Error Resume Next
        loTxtStream.Close()

        Exit Function
ErrorHandler:
        Call ErrorProc("fmAPsendBHQ_CanUpdateData")
        Resume L0
        Resume Next
    End Function


    ''' <summary>
    ''' Synchronises ID_User in the main menu database from a comma-separated file, inserting
    ''' unknown UserIDs and updating known ones when their values differ.
    ''' </summary>
    Public Sub UpdateUSERLIST(ByVal pvFileName As String)
        On Error GoTo ErrorHandler

        Dim lsTmp As String, loRs As FitsRS
        Dim loStream As System.IO.StreamReader, loCnx As FitsConnection
        Dim laAry As Object, lvUB As Object, lvLine As Object
        Dim loIDUSER As ID_USER
        Dim liRows As Integer

        If CheckIDE() = True Then
            gIDMENUCNTSTR = "PROVIDER=SQLOLEDB;DATA SOURCE=(local);INITIAL CATALOG=BK35MENU;USER ID=SA;Password=;"
        Else
            gIDMENUCNTSTR = GetSetting("SYS", "ID", "IDMENUCNTSTR", "")
        End If
        lsTmp = ""
        loCnx = New FitsConnection(gIDMENUCNTSTR)
        ' If the connection fails, the failure is logged with WriteAPLog and the file is never
        ' read.
        If loCnx.Open("", 0) = False Then
            lsTmp = _T("無法連結到主選單資料庫", "")
            WriteAPLog(App.EXEName, "UPD_USER", lsTmp, Nothing)
            GoTo L0
        End If

        loStream = New System.IO.StreamReader(pvFileName, System.Text.Encoding.Default)
        ' The first line is used as a header; its field count sets lvUB, the upper bound that
        ' every later line must reach, e.g. 5 header fields give lvUB = 4.
        lvLine = loStream.ReadLine
        laAry = Split(lvLine, ",")
        lvUB = UBound(laAry)
        ' One ID_USER object is reused for every line, and its fields are overwritten each time.
        loIDUSER = New ID_USER
        liRows = 1
        Do While loStream.EndOfStream = False
            lvLine = loStream.ReadLine
            liRows = liRows + 1
            laAry = Split(lvLine, ",")
            ' Lines with extra fields go to ValidateArray to rejoin quoted values split at commas;
            ' the array is not shortened, so the line still passes the check below.
            If UBound(laAry) > lvUB Then
                Call ValidateArray(laAry)
            End If
            ' Lines with too few fields are logged and skipped; liRows counts the header as row 1,
            ' so the first data line is reported as row 2.
            If UBound(laAry) < lvUB Then
                lsTmp = _T("第", "") & CStr(liRows) & _T("行欄位數錯誤", "") & ":" & lvLine
                WriteLog(lsTmp)
            Else
                ' Only the first five fields are used, so lvUB must be at least 4 or the indexing
                ' raises an error.
                loIDUSER.GrpID = UnQuot(laAry(0))
                loIDUSER.UserID = UnQuot(laAry(1))
                loIDUSER.UserName = UnQuot(laAry(2))
                loIDUSER.UserPwd = UnQuot(laAry(3))
                loIDUSER.Remark = UnQuot(laAry(4))
                vSQL = "Select grpid , UserID , UserName , UserPWD From ID_User "
                vSQL = vSQL & " Where UserID = " & QuotStr(loIDUSER.UserID, False)
                loRs = loCnx.Execute(vSQL, 0)
                If loRs.EOF Then
                    If loIDUSER.AddNew(loCnx) = False Then
                        lsTmp = _T("新增UserID失敗", "")
                        WriteLog(lsTmp)
                    End If
                Else
                    ' An existing user is updated only when the group, name or password differs; a
                    ' change to Remark alone writes nothing.
                    If loIDUSER.GrpID <> ("" & loRs("GrpID")) Or _
                       loIDUSER.UserName <> ("" & loRs("UserName")) Or _
                       loIDUSER.UserPwd <> ("" & loRs("UserPwd")) Then
                        vSQL = "UPDATE ID_USER SET "
                        vSQL = vSQL & " GrpID = " & QuotStr(loIDUSER.GrpID, False) & ", "
                        vSQL = vSQL & " UserID = " & QuotStr(loIDUSER.UserID, False) & ", "
                        vSQL = vSQL & " UserName = " & QuotStr(loIDUSER.UserName, False) & ", "
                        vSQL = vSQL & " UserPwd = " & QuotStr(loIDUSER.UserPwd, False) & ", "
                        vSQL = vSQL & " Remark = " & QuotStr(loIDUSER.Remark, False) & ""
                        vSQL = vSQL & " WHERE UserID = " & QuotStr(loIDUSER.UserID, False)
                        loCnx.Execute(vSQL, 0)
                    End If
                End If

            End If


            ' DoEvents runs once per line so the form stays responsive during long files.
            DoEvents()
        Loop
L0:     On Error Resume Next
        loStream.Close()
        loCnx.Close()

        Exit Sub
ErrorHandler:
        Call ErrorProc("UpdateUSERLIST")
        Resume L0
        Resume Next

    End Sub


    ''' <summary>
    ''' Rejoins, in place, elements that were split inside single-quoted values: an element that
    ''' starts with ' but does not end with ' opens a run, which is joined with commas until an
    ''' element ending with '. Results are written from index 0 upward, and the array keeps its
    ''' length.
    ''' </summary>
    Public Function ValidateArray(ByRef pvArray As Object) As Boolean
        On Error GoTo ErrorHandler

        Dim liI As Object, liArrayCount As Object
        Dim lvData As Object, lvContData As Object
        Dim lbCont As Boolean

        '   check array for ' , 
        liArrayCount = 0 : lbCont = False : ValidateArray = False
        ' Trace for {'a , b' , c}: 'a opens a run; b' closes it, and element 0 becomes 'a,b'; c
        ' becomes element 1, while element 2 keeps its old value c.
        For liI = 0 To UBound(pvArray)
            lvData = pvArray(liI)
            If lbCont = True Then
                lvContData = lvContData & "," & lvData
                If RightFS(lvData, 1) = "'" Then
                    lbCont = False
                    pvArray(liArrayCount) = lvContData
                    liArrayCount = liArrayCount + 1
                End If
            Else
                ' A lone ' element both starts and ends with a quote, so it counts as a complete
                ' field.
                If LeftFS(lvData, 1) = "'" Then
                    If RightFS(lvData, 1) = "'" Then
                        liArrayCount = liArrayCount + 1
                        lbCont = False
                    Else
                        lvContData = lvData
                        lbCont = True
                        Continue For
                    End If
                Else
                    liArrayCount = liArrayCount + 1
                    lbCont = False
                End If
                ' A run that never closes is never written back, so its pieces keep their original
                ' slots.
                pvArray(liArrayCount - 1) = lvData
            End If
        Next
        ' Returns True whenever the loop finishes without raising an error.
        ValidateArray = True

L0:     On Error Resume Next
        Exit Function
ErrorHandler:
        Call ErrorProc("fmAPSendBHQ_ValidateArray")
        Resume L0
        Resume Next

    End Function

#End Region




End Class
