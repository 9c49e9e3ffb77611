' Handles the send-to-headquarters form's option checkboxes, network diagnostics, a second FTP
' upload target and a material-order import. Each checkbox handler stores its option as Y or N in
' application settings, and cmdSendHost2_Click later reads the passive-mode value back.
' cmdSendHost2_Click uploads every file listed in fgDDLog to the second host and deletes each
' local file that uploads. LoadMatOrder parses a comma-separated order file into the scratch grid
' fgTmp, then writes each row into the matio table, updating rows that already match.
' CheckTable_ItemPromo creates the ItemPromo table and its indexes when a zero-row probe query
' fails.
Imports C1.Win.C1FlexGrid.Classic

Partial Public Class fmAPSendHQ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Scratch grid that LoadMatOrder clears and refills. Columns 0 to 3 hold material name,
    ''' quantity, date and IO number, and row 0 is a data row, not a header.
    ''' </summary>
    Friend WithEvents fgTmp As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic

    ''' <summary>
    ''' Each option handler stores Y or N under application BK3, section BKSendBHQ, keyed by the
    ''' checkbox name. On Error Resume Next makes a failed write pass silently.
    ''' </summary>
    Private Sub chkPingFirst_CheckedChanged(sender As Object, e As EventArgs) Handles chkPingFirst.CheckedChanged
        '-----------------------------------------------------
        On Error Resume Next
        If chkPingFirst.Checked = True Then
            SaveSetting("BK3", "BKSendBHQ", "chkPingFirst", "Y")
        Else
            SaveSetting("BK3", "BKSendBHQ", "chkPingFirst", "N")
        End If
    End Sub

    Private Sub chkAutoSilentSend_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoSilentSend.CheckedChanged
        '------------------------------------------------------------
        On Error Resume Next
        If chkAutoSilentSend.Checked = True Then
            SaveSetting("BK3", "BKSendBHQ", "chkAutoSilentSend", "Y")
        Else
            SaveSetting("BK3", "BKSendBHQ", "chkAutoSilentSend", "N")
        End If

    End Sub

    Private Sub chkNoUpdateMenu_CheckedChanged(sender As Object, e As EventArgs) Handles chkNoUpdateMenu.CheckedChanged
        '--------------------------------------------------------------------
        On Error Resume Next
        If chkNoUpdateMenu.Checked = True Then
            SaveSetting("BK3", "BKSendBHQ", "chkNoUpdateMenu", "Y")
        Else
            SaveSetting("BK3", "BKSendBHQ", "chkNoUpdateMenu", "N")
        End If
    End Sub

    Private Sub chkDownloadPDF_CheckedChanged(sender As Object, e As EventArgs) Handles chkDownloadPDF.CheckedChanged
        '-----------------------------------------------------------------------------
        On Error Resume Next
        If chkDownloadPDF.Checked = True Then
            SaveSetting("BK3", "BKSendBHQ", "chkDownloadPDF", "Y")
        Else
            SaveSetting("BK3", "BKSendBHQ", "chkDownloadPDF", "N")
        End If
    End Sub

    ''' <summary>
    ''' cmdSendHost2_Click reads this same BK3 key and passes the raw Y, N or empty string to
    ''' FitsFTP, so the key name and values must stay as they are.
    ''' </summary>
    Private Sub chkPassiveMode_CheckedChanged(sender As Object, e As EventArgs) Handles chkPassiveMode.CheckedChanged
        '-----------------------------------------------------------------------------
        On Error Resume Next
        If chkPassiveMode.Checked = True Then
            SaveSetting("BK3", "BKSendBHQ", "chkPassiveMode", "Y")
        Else
            SaveSetting("BK3", "BKSendBHQ", "chkPassiveMode", "N")
        End If
    End Sub

    Private Sub chkNoClear_CheckedChanged(sender As Object, e As EventArgs) Handles chkNoClear.CheckedChanged
        '-----------------------------------------------------------------------------
        On Error Resume Next
        If chkNoClear.Checked = True Then
            SaveSetting("BK3", "BKSendBHQ", "chkNoClear", "Y")
        Else
            SaveSetting("BK3", "BKSendBHQ", "chkNoClear", "N")
        End If
    End Sub


    Private Sub cmdSendStore_Click(sender As Object, e As EventArgs) Handles cmdSendStore.Click
        '---------------------------------------------------------
        On Error GoTo ERR_PROC
        Dim vCmd As String
        Dim vMsg As String = ""
        ' Only emptiness is checked here; the text goes into the OPEN line exactly as typed.
        If txtFtpHostIP.Text = "" Then
            vMsg = _T("請先設定FTP主機IP", "")
            DisplblMsg(lblMsg, vMsg, 0)
            Exit Sub
        End If
        ' The script is overwritten on every click. ftp -s reads it line by line, and the two
        ' lines after OPEN are the login name and password, taken from the settings.
        Using vFile = New System.IO.StreamWriter("C:\FTP.TXT", False)
            vFile.WriteLine("OPEN " & txtFtpHostIP.Text)
            vFile.WriteLine(GetSetting("BKSendBHQ", "FTP", "SendStoreUser", "store"))
            vFile.WriteLine(GetSetting("BKSendBHQ", "FTP", "SendStorePassword", "store"))
            vFile.WriteLine("pwd")
            vFile.WriteLine("dir")
            ' The script only logs in, lists the starting directory, changes into Storedd and
            ' prints the directory, so it tests the connection without transferring any file.
            vFile.WriteLine("cd Storedd")
            vFile.WriteLine("pwd")
            vFile.WriteLine("quit")
        End Using

        ' /k keeps the console open so the ftp output can be read; the script, which holds the
        ' password, is deleted once ftp ends. Process.Start does not wait for it to finish.
        vCmd = " /k ftp -s:C:\FTP.TXT & del C:\FTP.TXT"
        Process.Start("cmd", vCmd)


EXIT_PROC:
        On Error Resume Next
        Exit Sub

ERR_PROC:
        ErrorProc("cmdSendStore_Click")
        Resume EXIT_PROC
        Resume Next
    End Sub


    Private Sub cmdPingTest_Click(sender As Object, e As EventArgs) Handles cmdPingTest.Click
        '------------------------------------------------------------------
        On Error GoTo ERR_PROC
        Dim vCmd As String
        ' -n 20 sends twenty echo requests to a fixed address; ShellAndWait receives the whole
        ' command line.
        vCmd = "Ping -n 20 192.168.1.1"
        ShellAndWait(vCmd, 1, 0)

EXIT_PROC:
        On Error Resume Next
        Exit Sub

ERR_PROC:
        ErrorProc("cmdPingTest_Click")
        Resume EXIT_PROC
        Resume Next
    End Sub


    Private Sub cmdTestHinet_Click(sender As Object, e As EventArgs) Handles cmdTestHinet.Click
        '---------------------------------------------------------------
        On Error Resume Next
        Dim vCmd As String
        vCmd = "Ping -n 20 168.95.1.1"
        ShellAndWait(vCmd, 1, 0)
    End Sub


    Private Sub cmdPingHostIP_Click(sender As Object, e As EventArgs) Handles cmdPingHostIP.Click
        '-----------------------------------------------------------------------
        On Error GoTo ERR_PROC
        Dim vCmd As String
        ' Permits only letters, digits, dots, colons and hyphens, which covers host names and IPv4
        ' or IPv6 forms, so spaces or shell operators cannot be appended to the ping command.
        ' Other text exits with no message. An empty box passes because of the * quantifier, which
        ' gives a ping with no target.
        If Not System.Text.RegularExpressions.Regex.IsMatch(txtFtpHostIP.Text, "^[A-Za-z0-9.:\-]*$") Then
            Exit Sub
        End If
        vCmd = "Ping -n 20 " & txtFtpHostIP.Text
        ShellAndWait(vCmd, 1, 0)

EXIT_PROC:
        On Error Resume Next
        Exit Sub

ERR_PROC:
        ErrorProc("cmdPingHostIP_Click")
        Resume EXIT_PROC
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns True if ItemPromo exists or was created. The probe uses a condition that is never
    ''' true, so it returns no rows and fails only when the table is missing. Err.Number decides the
    ''' path because On Error Resume Next is active for the whole function.
    ''' </summary>
    Private Function CheckTable_ItemPromo() As Boolean
        '--->檢查促銷資料表, 如果沒有就創一個
        '--->這是新增的檔案大多數的人不會有，所以需程式創建
        '-------------------------------------------------------------------
        On Error Resume Next
        Dim rs As FitsRS
        Dim vMsg As String = ""
        CheckTable_ItemPromo = False
        vSQL = "Select * from ItemPromo "
        vSQL = vSQL & " Where 1 <> 1 "
        rs = goFC.Execute(vSQL, 0)
        If Err.Number = 0 Then
            CheckTable_ItemPromo = True
            Exit Function
        End If
        ' Clears the probe's error so the check after CREATE TABLE sees only that statement's
        ' error.
        Err.Number = 0
        ' PG_SQL gets a serial key. Any other gDBDscp value gets IDENTITY(1,1), a named
        ' primary-key constraint and money for SpecialPrice.
        If gDBDscp = "PG_SQL" Then
            vSQL = "CREATE TABLE ITEMPROMO ("
            vSQL = vSQL & "   RNo serial PRIMARY KEY ,"
            vSQL = vSQL & "   PDateB timestamp NULL ,"
            vSQL = vSQL & "   PDateE timestamp NULL ,"
            vSQL = vSQL & "   PTimeB varchar (5) NULL ,"
            vSQL = vSQL & "   PTimeE varchar (5) NULL ,"
            vSQL = vSQL & "   CustType varchar (20) NULL ," ' No Use
            vSQL = vSQL & "   ItemName varchar (40) NULL ,"
            vSQL = vSQL & "   ItemCode varchar (20) NULL ,"
            vSQL = vSQL & "   DiscountRate integer NULL ," ' No Use
            vSQL = vSQL & "   SpecialPrice numeric(15,4)  NULL ,"
            vSQL = vSQL & "   StoreID varchar (12) NULL ,"               ' No Use
            vSQL = vSQL & "   UserID varchar (20) NULL ,"
            vSQL = vSQL & "   Remark varchar (40) NULL ,"
            vSQL = vSQL & "   FileDate timestamp NULL ,"
            vSQL = vSQL & "   UpdDate timestamp NULL )"
        Else
            vSQL = "CREATE TABLE ITEMPROMO ("
            vSQL = vSQL & "   RNo int IDENTITY (1, 1) NOT NULL ,"
            vSQL = vSQL & "   PDateB datetime NULL ,"
            vSQL = vSQL & "   PDateE datetime NULL ,"
            vSQL = vSQL & "   PTimeB nvarchar (5) NULL ,"
            vSQL = vSQL & "   PTimeE nvarchar (5) NULL ,"
            vSQL = vSQL & "   CustType nvarchar (20) NULL ,"       ' No Use
            vSQL = vSQL & "   ItemName nvarchar (40) NULL ,"
            vSQL = vSQL & "   ItemCode nvarchar (20) NULL ,"
            vSQL = vSQL & "   DiscountRate int NULL ,"
            vSQL = vSQL & "   SpecialPrice money  NULL ,"
            vSQL = vSQL & "   StoreID nvarchar (12) NULL ,"        ' No Use
            vSQL = vSQL & "   UserID nvarchar (20) NULL ,"
            vSQL = vSQL & "   Remark nvarchar (40) NULL ,"
            vSQL = vSQL & "   FileDate datetime NULL ,"
            vSQL = vSQL & "   UpdDate datetime NULL"
            vSQL = vSQL & "   , CONSTRAINT [PKeyItemPromo] PRIMARY KEY ([RNo]))"
        End If
        goFC.Execute(vSQL, 0)
        ' A failed create shows a message and returns False, so callers should not go on to use
        ' the table.
        If Err.Number <> 0 Then
            vMsg = _T("無法建立促銷檔，本作業無法執行", "")
            frmMsg.ShowMsg(vMsg, "", False)
            Exit Function
        End If
        ' Index errors are not checked. The table was just created, so a failed index only leaves
        ' it unindexed, and the function still returns True.
        vSQL = " CREATE  INDEX idx_ItemPromo_01 ON ItemPromo(PDateB , PDateE)"
        goFC.Execute(vSQL, 0)
        vSQL = " CREATE  INDEX idx_ItemPromo_02 ON ItemPromo(PTimeB , PTimeE)"
        goFC.Execute(vSQL, 0)
        vSQL = " CREATE  INDEX idx_ItemPromo_03 ON ItemPromo(CustType)"
        goFC.Execute(vSQL, 0)
        vSQL = " CREATE  INDEX idx_ItemPromo_04 ON ItemPromo( ItemName)"
        goFC.Execute(vSQL, 0)
        CheckTable_ItemPromo = True

EXIT_PROC:
        On Error Resume Next
        Exit Function

ERR_PROC:
        ErrorProc("fmBKSendBHQ_CheckTable_Promo")
        Resume EXIT_PROC
        Resume Next
    End Function


    Private Sub lblTitle_Click(sender As Object, e As EventArgs)

    End Sub


    Private Sub cmdMatOrder_Click(sender As Object, e As EventArgs) Handles cmdMatOrder.Click
        '--------------------------------------------------------------------
        On Error GoTo ERR_PROC

        fmMatOrder.ShowDialog()

EXIT_PROC:
        On Error Resume Next
        Exit Sub

ERR_PROC:
        ErrorProc("cmdMatOrder_Click")
        Resume EXIT_PROC
        Resume Next
    End Sub


    ''' <summary>
    ''' Opens the file named by gLOGFile; lblMode does the same for gERRFile. A missing file only
    ''' produces a status message.
    ''' </summary>
    Private Sub lblDate_DoubleClick(sender As Object, e As EventArgs) Handles lblDate.DoubleClick
        '------------------------------------------------------------
        On Error GoTo ERR_PROC
        Dim vMsg As String = ""

        If FileExists(gLOGFile) Then
            OpenTxtFile(gLOGFile)
        Else
            vMsg = _T("沒找到檔案:", "") & gLOGFile
            DisplblMsg(lblMsg, vMsg, 0)
        End If

EXIT_PROC:
        On Error Resume Next
        Exit Sub

ERR_PROC:
        ErrorProc("lblDate_DoubleClick")
        Resume EXIT_PROC
        Resume Next
    End Sub

    Private Sub lblMode_DoubleClick(sender As Object, e As EventArgs) Handles lblMode.DoubleClick
        '------------------------------------------------------------
        On Error GoTo ERR_PROC
        Dim vMsg As String = ""

        If FileExists(gERRFile) Then
            OpenTxtFile(gERRFile)
        Else
            vMsg = _T("沒找到檔案:", "") & gERRFile
            DisplblMsg(lblMsg, vMsg, 0)
        End If


EXIT_PROC:
        On Error Resume Next
        Exit Sub

ERR_PROC:
        ErrorProc("lblMode_DoubleClick")
        Resume EXIT_PROC
        Resume Next
    End Sub


    Private Sub cmdLoadStoreMenu_Click(sender As Object, e As EventArgs)
        '-------------------------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' Imports material receipts for this store from the comma-separated file pvFileName, read with
    ''' the system default encoding. The expected fields are store ID, operation date, material
    ''' name, quantity and an optional hold suffix. Rows are staged in fgTmp first and written to
    ''' matio afterwards, so the whole file is read before any database change.
    ''' </summary>
    Public Sub LoadMatOrder(pvFileName As String)
        '-----------------------------------------------------
        On Error GoTo ERR_PROC
        Dim vMsg As String
        Dim rs As FitsRS
        Dim I As Integer
        Dim vIONo As String
        Dim vFile As System.IO.StreamReader
        Dim vBuf As String
        Dim vAry() As String
        Dim isHold As String
        Dim OpDate, vMat As String
        Dim oMatIO As MATIO
        Const vSepChar As String = ","
        ' If any later step raises an error, ERR_PROC logs it and EXIT_PROC still closes this
        ' reader. Resetting fgTmp.Rows to 0 discards an earlier import, so staged rows start at
        ' index 0.
        vFile = New System.IO.StreamReader(pvFileName, System.Text.Encoding.Default)
        ' 初始化
        fgTmp.Rows = 0 : fgTmp.Cols = 5

        isHold = ""

        ' 減少資料設定錯誤
        oMatIO = New MATIO

        Do While Not vFile.EndOfStream
            vBuf = vFile.ReadLine
            ' A plain split on commas, after which UnQuot strips the quotes from each field. A
            ' line for this store with fewer than four fields raises an index error, which ends
            ' the import through ERR_PROC before any database write.
            vAry = Split(vBuf, vSepChar)
            ' 只看本店
            If UnQuot(vAry(0)) <> gStoreID Then Continue Do

            ' 提取主要欄位值
            OpDate = UnQuot(vAry(1))
            ' Reset on each line so one line's hold suffix never carries into the next.
            isHold = ""
            If UBound(vAry) > 3 Then isHold = UnQuot(vAry(4))
            ' The IO number is the date as yyMMdd, then -H0, then the suffix. A fifth field of 2
            ' gives a number ending -H02, and a four-field line gives one ending -H0.
            vIONo = FormatFS(OpDate, "yyMMdd") + "-H0" + isHold
            ' 加入一筆資料
            vBuf = UnQuot(vAry(2)) + vbTab
            vBuf = vBuf + UnQuot(vAry(3)) + vbTab
            vBuf = vBuf + OpDate + vbTab
            vBuf = vBuf + vIONo
            fgTmp.AddItem(vBuf)
        Loop


        ' Lets the UI repaint once the file has been staged.
        DoEvents()
        ' 查詢原料是否存在
        ' --> 木耳	30  12.7    本店    0827-H0
        For I = 0 To fgTmp.Rows - 1
            ' BK3的資料待處理的有同一份單不同原料所以單號無法判斷
            vMat = fgTmp(I, 0)
            OpDate = fgTmp(I, 2)
            vIONo = fgTmp(I, 3)
            ' Material details come from MatList by exact name. An unknown name still imports,
            ' with an empty number, type and unit and a zero price.
            vSQL = "Select * From MatList "
            vSQL = vSQL & " Where MatName = " & QuotStr(vMat, False)
            rs = goFC.Execute(vSQL, 0)
            If rs.EOF Then
                oMatIO.MatNo = ""
                oMatIO.MatType = ""
                oMatIO.MatUnit = ""
                oMatIO.MatPrice = 0
            Else
                oMatIO.MatNo = rs.Item("MatNo") & ""
                oMatIO.MatType = rs.Item("MatType") & ""
                oMatIO.MatUnit = rs.Item("MatUnit") & ""
                oMatIO.MatPrice = ValFS(rs.Item("MatPrice") & "")
            End If
            ' oMatIO is reused for every row. Each field assigned here is set again on every pass,
            ' so none of these values leak from the previous row.
            oMatIO.OPDate = OpDate
            oMatIO.MatIONo = vIONo
            oMatIO.MatName = vMat
            oMatIO.InQty = ValFS(fgTmp(I, 1))
            oMatIO.SInQty = 0
            oMatIO.SOutQty = 0
            oMatIO.ScrapQty = 0
            oMatIO.Remark = ""
            oMatIO.StoreID = gStoreID
            ' --->確認資料是否存在
            vSQL = "Select * from matio "
            ' A row that matches date, material name and IO number counts as the same receipt. Its
            ' InQty is overwritten, not added to, and no new row is inserted, so importing the
            ' same file again leaves quantities unchanged.
            vSQL = vSQL & " Where OPDate = " & goFC.QuotDate(OpDate)
            vSQL = vSQL & " And MatName = " & QuotStr(vMat, False)
            vSQL = vSQL & " And MatIONo = " & QuotStr(vIONo, False)
            rs = goFC.Execute(vSQL, 0)
            If Not rs.EOF Then
                vSQL = "update matio set InQty = " & ValFS(fgTmp(I, 1))
                vSQL = vSQL & " , MatIONo = " & QuotStr(vIONo, False)
                vSQL = vSQL & "where OPDate = " & goFC.QuotDate(OpDate)
                vSQL = vSQL & " And MatName = " & QuotStr(vMat, False)
                vSQL = vSQL & " And MatIONo = " & QuotStr(vIONo, False)
                goFC.Execute(vSQL, 0)
                Continue For
            End If
            ' A failed insert is logged and stops the loop. Later rows are not imported, and
            ' earlier ones stay written.
            If Not oMatIO.AddNew(goFC) Then
                vMsg = "uMatIO.AddNew Error"
                WriteLog(vMsg)
                Exit For
            End If
        Next

EXIT_PROC:
        On Error Resume Next
        vFile.Close()
        Exit Sub

ERR_PROC:
        ErrorSave("LoadMatOrder", "")
        Resume EXIT_PROC
        Resume Next
    End Sub

    ''' <summary>
    ''' Reads the port from the numeric keypad, and Cancel leaves the setting alone. Only a dot is
    ''' rejected. An empty entry is stored, and cmdSendHost2_Click treats it as port 21.
    ''' </summary>
    Private Sub cmdFtpPort2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFtpPort2.Click
        '-------------------------------------------------------------------------------
        On Error GoTo ERR_PROC
        Dim vMsg As String = ""
        Dim vPort As String = ""
        If frmNumKey.ShowInput(vPort, _T("請輸入FTP連接埠號", ""), "") = False Then
            Exit Sub
        End If
        If vPort <> "" AndAlso InStr(1, vPort, ".") <> 0 Then
            vMsg = _T("連接埠不可有非數字的字元", "")
            frmMsg.ShowMsg(vMsg, "", False)
            Exit Sub
        End If
        txtFtpPort2.Text = vPort
        SaveSetting("BKSendBHQ", "FTP", "FtpPort2", Trim(txtFtpPort2.Text))

EXIT_PROC:
        On Error Resume Next
        Exit Sub

ERR_PROC:
        ErrorProc("cmdFtpPort2_Click")
        Resume EXIT_PROC
        Resume Next
    End Sub

    ''' <summary>
    ''' Uploads each file listed in fgDDLog to the second FTP host, into the remote directory from
    ''' the SendDir setting, and records a status per row in column 1. Every early exit jumps to
    ''' EXIT_PROC, which closes the connection, shows the button again and restores the cursor.
    ''' </summary>
    Private Sub cmdSendHost2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSendHost2.Click
        '--------------------------------------------------------------------------------------------------------
        On Error GoTo ERR_PROC
        Dim vIP2, vUserName, vPWD, vPassive, vPort As String
        Dim vSendDir As String
        Dim oFTP As FitsFTP
        Dim vErr As String
        Dim vMsg As String
        Dim vLogDir As String
        Dim I As Integer
        Dim vLine As String
        Dim vFileName As String
        Cursor = Cursors.WaitCursor
        ' Hidden while sending because DoEvents in the loop lets clicks through, and another click
        ' would otherwise start a second upload.
        cmdSendHost2.Visible = False
        vLogDir = lblDDLog.Text
        If vLogDir = "" Then
            vMsg = "傳送目錄錯誤"
            DisplblMsg(lblMsg, vMsg, 0)
            GoTo EXIT_PROC
        ElseIf DirExists(vLogDir) = False Then
            vMsg = "傳送目錄不存在"
            DisplblMsg(lblMsg, vMsg, 0)
            GoTo EXIT_PROC
        End If
        vSendDir = GetSetting("BKSendBHQ", "FTP", "SendDir", "")
        If vSendDir = "" Then
            vMsg = "上傳目錄錯誤"
            DisplblMsg(lblMsg, vMsg, 0)
            GoTo EXIT_PROC
        End If
        If Trim(txtHostIP2.Text) = "" Then
            vMsg = _T("未設定FTP主機IP", "")
            DisplblMsg(lblMsg, vMsg, 0)
            GoTo EXIT_PROC

        End If
        vIP2 = txtHostIP2.Text
        vUserName = GetSetting("BKSendBHQ", "FTP", "FtpUserName", "")
        vPWD = GetSetting("BKSendBHQ", "FTP", "FtpPassword", "")
        vPassive = GetSetting("BK3", "BKSendBHQ", "chkPassiveMode", "")
        ' An empty port falls back to the standard FTP port 21.
        If txtFtpPort2.Text = "" Then
            vPort = "21"
        Else
            vPort = txtFtpPort2.Text
        End If
        oFTP = New FitsFTP(vIP2, vUserName, vPWD, vPassive, vPort)

        If oFTP.Open() = False Then
            vMsg = _T("無法開啟FTP 伺服器", "")
            frmMsg.ShowMsg(vMsg, "", False)
            GoTo EXIT_PROC
        End If
        ' The leading slash makes the path absolute from the FTP root.
        If oFTP.ChDir("/" & vSendDir) = False Then
            vMsg = _T("無法CD到目錄:" & vSendDir, "")
            frmMsg.ShowMsg(vMsg, "", False)
            GoTo EXIT_PROC
        End If

        vMsg = "開始上傳交易檔到第2台FTP主機.."
        DisplblMsg(lblMsg, vMsg, 0)
        WriteAPLog(App.EXEName, "FTP", vMsg, Nothing)
        ' Row 0 is not processed; entries start at row 1.
        For I = 1 To fgDDLog.Rows - 1
            vLine = fgDDLog(I, 0)
            vFileName = ""
            ' An entry containing a colon is taken as a full path with a drive letter and is
            ' uploaded under its bare file name. Any other entry is a file name inside the log
            ' directory.
            If InStr(1, vLine, ":") > 0 Then
                vFileName = vLine
                vLine = GetFileName(vLine)
            Else
                vFileName = vLogDir & "\" & vLine
            End If
            If FileExists(vFileName) = False Then
                vErr = _T("檔案不存在", "")
            ElseIf oFTP.PutFile(vFileName, vLine, vErr) = False Then
                If vErr = "" Then vErr = _T("FTP失敗", "")
            Else
                ' Deleting the local file after a successful put means a later run reports it as
                ' missing rather than sending it twice.
                Kill(vFileName)
            End If
            ' Column 1 shows the OK text when vErr is empty, and the error text otherwise.
            If vErr = "" Then
                fgDDLog(I, 1) = _T("上傳OK", "")
                vMsg = vLine & _T("上傳OK", "")
            Else
                fgDDLog(I, 1) = vErr
                vMsg = vLine & _T("上傳失敗", "") & ": " & vErr
            End If
            DisplblMsg(lblMsg, vMsg, 0)
            DoEvents()
        Next

EXIT_PROC:
        On Error Resume Next
        oFTP.Close()
        cmdSendHost2.Visible = True
        Cursor = Cursors.Default
        Exit Sub

ERR_PROC:
        ErrorProc("fmAPSENDHQ_cmdSendHost2_Click")
        Resume EXIT_PROC
        Resume Next
    End Sub

    Private Sub cmdSetFTP2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetFTP2.Click
        '-----------------------------------------------------------------
        SaveSetting("BKSendBHQ", "FTP", "HostIP2", Trim(txtHostIP2.Text))
        SaveSetting("BKSendBHQ", "FTP", "FtpPort2", Trim(txtFtpPort2.Text))
        Dim vMsg As String = _T("寫入完成", "")
        DisplblMsg(lblMsg, vMsg, 0)
        getFTPsetting() ' 讀取 管理者工作的對外FTP主機 值 ->  已由 管理者工作接手處理

    End Sub

    ''' <summary>
    ''' Stores the send-to-second-host option as Y or N like the other checkboxes, but with no error
    ''' handler.
    ''' </summary>
    Private Sub chkSendHostIP2_CheckedChanged(sender As Object, e As EventArgs) Handles chkSendHostIP2.CheckedChanged
        '------------------------------------------------------------------
        If chkSendHostIP2.Checked = True Then
            SaveSetting("BK3", "BKSendBHQ", "chkSendHostIP2", "Y")
        Else
            SaveSetting("BK3", "BKSendBHQ", "chkSendHostIP2", "N")
        End If
    End Sub
End Class
