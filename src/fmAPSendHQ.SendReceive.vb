Partial Public Class fmAPSendHQ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs one full exchange with the head office: it uploads every file listed in fgList,
    ''' downloads the head-office update files, loads the ones it recognises into the database, and
    ''' can then hand off to the second-host send. Each step only warns on failure and the run goes
    ''' on, except for the FTP open and the two directory changes, which end the run.
    ''' </summary>
    Private Sub cmdExec_Click(sender As Object, e As System.EventArgs) Handles cmdExec.Click

        ' Any runtime error below goes to errPrc, which logs it and resumes at endPrc, so the form
        ' is always unlocked and any open transaction rolled back.
        On Error GoTo errPrc
        Dim vMsg As String = ""
        Dim vOKFile As String = ""
        Dim vDir As String
        Dim vFTP As FitsFTP
        ' An empty or missing directory stops the run before the form is locked or any FTP
        ' connection is made.
        vDir = txtDir.Text.Trim
        If vDir = "" Then
            vMsg = _T("請先選擇目錄")
            DisplblMsg(lblMsg, vMsg)
            GoTo endPrc
        Else
            If DirExists(vDir) = False Then
                vMsg = _T("選擇目錄錯誤")
                DisplblMsg(lblMsg, vMsg)
                GoTo endPrc
            End If
        End If
        ' Under Mono, files move only by full path: C:\BK35\DAT is a folder under the working one.
        vDir = IO.Path.GetFullPath(vDir)
        Dim vLogDir As String
        Dim vEXEdir As String
        ' LOG and EXE are looked for under GetPath(vDir). An empty vLogDir later means uploaded
        ' files are neither moved nor deleted, and a missing EXE folder sends program downloads to
        ' App.Path.
        vLogDir = GetPath(vDir) & "\LOG"
        If DirExists(vLogDir) = False Then vLogDir = ""
        vEXEdir = GetPath(vDir) & "\EXE"
        If DirExists(vEXEdir) = False Then vEXEdir = App.Path

        If Trim(txtFtpHostIP.Text) = "" Then
            vMsg = _T("未設定FTP主機IP")
            DisplblMsg(lblMsg, vMsg)
            GoTo endPrc
        End If
        If chkPingFirst.Checked Then
            Dim vPingCmd As String
            ' The host text goes to the shell only when it holds just letters, digits, dots,
            ' colons and hyphens. The ping result is not checked, and the run goes on either way.
            If System.Text.RegularExpressions.Regex.IsMatch(Trim(txtFtpHostIP.Text), "^[A-Za-z0-9.:\-]+$") Then
                vPingCmd = "Ping -n 7 " & txtFtpHostIP.Text
                ShellAndWait(vPingCmd)
            End If
        End If
        Dim vDoNotGenDDFile As String
        Dim vOpDate As String
        ' A missing parameter counts as "N". The value is upper-cased, so "y" also means that
        ' uploaded files are deleted instead of moved to LOG.
        If GetParamValue("DoNotGenDDFile", vDoNotGenDDFile) = False Then
            vDoNotGenDDFile = "N"
        Else
            vDoNotGenDDFile = UCase(vDoNotGenDDFile)
        End If
        ' An OPDATE parameter overrides gOPDate, which then sets the date part of the StoreMenu,
        ' TC, PC, SS and XX file names below.
        If GetParamValue("OPDATE", vOpDate) = True Then
            gOPDate = vOpDate
        End If

        ' The form is locked from here on and unlocked both at the normal end and in endPrc, so
        ' every exit path after this line restores it.
        cmdExec.Visible = False
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        vFTP = New FitsFTP
        Dim vErrMsg As String = ""
        If vFTP.Open() = False Then
            vMsg = _T("無法開啟FTP 伺服器")
            frmMsg.ShowMsg(vMsg)
            GoTo endPrc
        End If
        ' Uploads go into SendDir under the FTP root; failing to reach it ends the run before
        ' anything is sent.
        If vFTP.ChDir("/" & vFTP.SendDir) = False Then
            vMsg = _T("無法CD到目錄:" & vFTP.SendDir, "")
            frmMsg.ShowMsg(vMsg)
            GoTo endPrc
        End If
        '*** Send File from Dir
        vMsg = _T("開始上傳每日交易檔..")
        DisplblMsg(lblMsg, vMsg)
        WriteAPLog(App.EXEName, "FTP", vMsg)
        Dim vI As Integer
        vErrMsg = ""
        ' Row 0 is skipped. Column 0 holds the file key and column 1 receives the per-file result.
        For vI = 1 To fgList.Rows - 1
            Dim vGridKey As String
            Dim vFile As String
            Dim vLogFile As String

            vGridKey = fgList(vI, 0)
            vFile = ""
            vLogFile = ""

            ' A key with a colon is a full path, sent under its bare file name and given no log
            ' name, so it is never moved or deleted. Otherwise "D01.TXT" becomes vDir\D01.TXT,
            ' with LOG\D01.TXT as its log name.
            If InStr(1, vGridKey, ":") > 0 Then
                vFile = vGridKey
                vGridKey = GetFileName(vGridKey)
                vLogFile = ""
            Else
                vFile = vDir & "\" & vGridKey
                vLogFile = vLogDir & "\" & vGridKey
            End If
            ' A missing file only marks its own row; the loop goes on with the next row.
            If FileExists(vFile) = False Then
                vErrMsg = _T("檔案不存在")
            Else
                If UCase(LeftFS(vGridKey, 6)) = "DONGLE" Then
                    ' A failed put jumps straight to the row result and skips the move below, so
                    ' the local file stays for the next run.
                    If vFTP.PutFile(vFile, vGridKey, vErrMsg) = False Then
                        If vErrMsg = "" Then
                            vErrMsg = _T("FTP失敗")
                        End If
                        GoTo showResult
                    End If
                Else
                    If vFTP.PutFile(vFile, vGridKey, vErrMsg) = False Then
                        If vErrMsg = "" Then
                            vErrMsg = _T("FTP失敗")
                        End If
                        GoTo showResult
                    End If
                End If
                WriteLog("sLogDir=" & vLogDir)
                WriteLog("sFileLog=" & vLogFile)
                ' The move needs both a LOG folder and a relative key. Any older LOG copy of the
                ' same name is deleted first, because File.Move throws when the target already
                ' exists.
                If vLogDir <> "" And vLogFile <> "" Then
                    If FileExists(vLogFile) Then
                        Kill(vLogFile)
                    End If
                    If FileExists(vFile) Then
                        ' With chkNoClear ticked the sent file stays in vDir untouched.
                        If chkNoClear.Checked Then GoTo showResult
                        If vDoNotGenDDFile = "Y" Then
                            Kill(vFile)
                        Else
                            WriteLog("Move to " & vLogDir)
                            IO.File.Move(vFile, vLogFile)
                        End If
                    End If
                End If
            End If
' A row shows OK only when vErrMsg is empty at this point. DoEvents lets the grid repaint between
' files.
showResult:
            If vErrMsg = "" Then
                fgList(vI, 1) = _T("上傳OK")
                vMsg = vGridKey & _T("上傳OK")
            Else
                fgList(vI, 1) = vErrMsg
                vMsg = vGridKey & _T("上傳失敗") & ": " & vErrMsg
            End If
            DisplblMsg(lblMsg, vMsg)
            DoEvents()
        Next
        '*** Get file from Host
        vMsg = _T("開始下載總部更新檔案..")
        DisplblMsg(lblMsg, vMsg)
        DoEvents()
        ' Downloads come from GetDir under the FTP root. Failing to reach it ends the run after
        ' the uploads are done.
        If vFTP.ChDir("/" & vFTP.GetDir) = False Then
            vMsg = _T("無法CD到目錄:" & vFTP.GetDir, "")
            frmMsg.ShowMsg(vMsg)
            GoTo endPrc
        End If
        Dim vGetFiles As New List(Of String)
        Dim vII As Integer
        ' vGetFiles receives the fetched names and vDir is the target. The later checks of these
        ' files look them up in vDir.
        If vFTP.GetFile(vDir, "*.txt", vGetFiles, vErrMsg) = True Then
            vMsg = _T("下載更新檔案(存入DAT目錄)")
            fgGetList.AddItem(vMsg)
            For vII = 0 To vGetFiles.Count - 1
                Dim vLoadFile As String
                WriteLog("get:" & vGetFiles(vII))
                vLoadFile = GetFileName(vGetFiles(vII))
                ' Blank entries in the returned list are skipped before anything is shown or
                ' loaded.
                If vGetFiles(vII) = "" Then Continue For
                fgGetList.AddItem(vGetFiles(vII))
                WriteAPLog("BKSendBHQ", "FTP", _T("下載更新檔案:") & vGetFiles(vII))
                '*** Process Promote file
                If LeftFS(vLoadFile, 2) = "PP" Then
                    goFC.BeginTrans()
                    vSQL = "delete from promol2 "
                    goFC.Execute(vSQL)

                    Dim vCnt As Integer = 0
                    Dim vErr As Integer = 0
                    ' A load that fails keeps the promotions there were, and the file for the next run.
                    If LoadText2DB(vDir & "\" & vLoadFile, "PromoL2", gCnt, vCnt, vErr) = False Then
                        goFC.RollbackTrans()
                        Continue For
                    End If
                    goFC.CommitTrans()
                    vOKFile = vDir & "\" & GetFileNameNoExt(vLoadFile) & "_OK.TXT"
                    If FileExists(vOKFile) Then
                        Kill(vOKFile)
                    End If
                    System.IO.File.Move(vDir & "\" & vLoadFile, vOKFile)
                End If

                ' USER files are applied once per file name. The name is recorded under
                ' BKSENDBHQ/USERLIST, so a later file with the same name is only logged while that
                ' setting remains.
                If LeftFS(vLoadFile, 4) = "USER" Then
                    Dim vImportUser As String
                    vImportUser = GetSetting("BKSENDBHQ", "USERLIST", vLoadFile)
                    If vImportUser = "" Then
                        UpdateUSERLIST(vDir & "\" & vLoadFile)
                        SaveSetting("BKSENDBHQ", "USERLIST", vLoadFile, "OK")
                    Else
                        vMsg = "File Done:" & vLoadFile
                        WriteLog(vMsg)
                    End If
                End If
                ' MATORDER.TXT is loaded only when gvCustApp is "STL"; the name is compared
                ' without regard to case.
                If gvCustApp = "STL" Then
                    If UCase(vLoadFile) = "MATORDER.TXT" Then
                        LoadMatOrder(vDir & "\" & vLoadFile)
                    End If
                End If
            Next
        Else
            ' A failed download is only listed and logged; the run goes on to the optional
            ' downloads and the file loads below.
            vMsg = _T("下載更新檔案:") & vErrMsg
            fgGetList.AddItem(vMsg)
            DisplblMsg(lblMsg, vMsg)
            WriteAPLog("BKSendBHQ", "FTP", _T("下載更新檔案:") & vErrMsg)
        End If
        DoEvents()
        Pause(1)
        vGetFiles.Clear()
        ' Program files go to vEXEdir only when the box is ticked. On failure the message stays up
        ' for a 5-second pause.
        If chkUpdateEXE.Checked Then
            If vFTP.GetFile(vEXEdir, "*.EXE", vGetFiles, vErrMsg) = True Then
                vMsg = _T("程式更新檔(存入EXE目錄)")
                fgGetList.AddItem(vMsg)
                For vII = 0 To vGetFiles.Count - 1
                    If vGetFiles(vII) = "" Then Continue For
                    fgGetList.AddItem(vGetFiles(vII))
                Next
            Else
                DisplblMsg(lblMsg, _T("下載程式檔:") & vErrMsg)
                Pause(5)
            End If
        End If
        DoEvents()
        ' PDFs land in vDir beside the text files and are only listed, not loaded.
        If chkDownloadPDF.Checked Then
            Pause(1)
            vGetFiles.Clear()
            If vFTP.GetFile(vDir, "*.pdf", vGetFiles, vErrMsg) = True Then
                vMsg = _T("下載PDF檔案(存入DAT目錄)")
                fgGetList.AddItem(vMsg)
                For vII = 0 To vGetFiles.Count - 1
                    If vGetFiles(vII) = "" Then Continue For
                    fgGetList.AddItem(vGetFiles(vII))
                Next
            Else
                DisplblMsg(lblMsg, _T("下載PDF檔案:") & vErrMsg)
                Pause(3)
            End If
        End If
        DoEvents()
        vMsg = _T("總部更新檔案下載完成.")
        WriteLog(vMsg)
        DisplblMsg(lblMsg, vMsg)
        WriteAPLog("BKSendBHQ", "FTP", _T("開始總部更新作業:") & gOPDate)
        Dim vLI As Integer
        Dim vFileChk As String
        ' Any downloaded menu, code or shift file that now exists in txtDir shows cmdLoadMenu. The
        ' status lines added to fgGetList match none of these names.
        For vLI = 1 To fgGetList.Rows - 1
            vFileChk = txtDir.Text & "\" & fgGetList(vLI, 0)
            If FileExists(vFileChk) Then
                Select Case fgGetList(vLI, 0)
                    Case "MENUTYPE.TXT", "MENUITEM.TXT", "MENUNOTE.TXT"
                        cmdLoadMenu.Visible = True
                    Case "XXCODE.TXT", "XXCODETYPE.TXT"
                        cmdLoadMenu.Visible = True
                    Case "RPTTIMESET.TXT", "SHIFT.TXT"
                        cmdLoadMenu.Visible = True
                End Select
            End If
        Next
        '*** Process Menu File 
        Dim vStoreMenuFile As String
        Dim vStoreOKFile As String
        Dim vStoreMenuFileDate As String = ""
        Dim vStoreMenuLogFile As String

        vStoreMenuFile = vDir & "\StoreMenu.TXT"
        vStoreOKFile = ""

        ' The LOG path is taken relative to vDir. The old copy is deleted with errors ignored,
        ' since it may not exist.
        vStoreMenuLogFile = vDir & "\..\LOG\StoreMenu.TXT"
        If FileExists(vStoreMenuFile) Then
            On Error Resume Next
            Kill(vStoreMenuLogFile)
            On Error GoTo errPrc

            ' A skipped or already-applied StoreMenu is moved to LOG, so it is not offered again.
            If chkNoUpdateMenu.Checked Then
                WriteAPLog("BKSendBHQ", "FTP", _T("StoreMenu更新: ") & _T("chkNoUpdateMenu不更新"))
                IO.File.Move(vStoreMenuFile, vStoreMenuLogFile)
            Else
                ' CanUpdateData also returns the file's date, which is shown to the user and saved
                ' as LastFileDate after a successful load.
                If CanUpdateData(vStoreMenuFile, vStoreMenuFileDate) = False Then
                    WriteAPLog("BKSendBHQ", "FTP", _T("StoreMenu更新: ") & _T("同時間檔案已更新"))
                    IO.File.Move(vStoreMenuFile, vStoreMenuLogFile)
                Else
                    '*** Load StoreMenu file
                    vMsg = _T("找到更新Menu檔(StoreMenu.txt)") & vbCrLf
                    vMsg = vMsg & _T("檔案日期") & ": " & vStoreMenuFileDate & vbCrLf
                    vMsg = vMsg & _T("要進行更新作業嗎") & "?"
                    ' If the user cancels or the load fails, the file stays in vDir and is offered
                    ' again on the next run.
                    If frmSure.ShowMsg(vMsg, "", True) = True Then
                        If LoadStoreMenu(vStoreMenuFile) = True Then
                            vMsg = _T("更新Menu作業完成") & "."
                            WriteAPLog("BKSendBHQ", "FTP", _T("StoreMenu更新") & ": " & vMsg)

                            ' The OK name carries gOPDate, for example
                            ' StoreMenu_<yyyyMMdd>_OK.TXT; an earlier OK file of the same day is
                            ' replaced.
                            vStoreOKFile = vDir & "\StoreMenu_" & FormatFS(gOPDate, "yyyyMMdd") & "_OK.TXT"
                            If FileExists(vStoreOKFile) Then
                                Kill(vStoreOKFile)
                            End If
                            IO.File.Move(vStoreMenuFile, vStoreOKFile)

                            SetParamValue("LastFileDate", vStoreMenuFileDate)
                        Else
                            vMsg = _T("更新Menu作業失敗.")
                            WriteAPLog("BKSendBHQ", "FTP", _T("StoreMenu更新") & ": " & vMsg)
                        End If
                    Else
                        WriteAPLog("BKSendBHQ", "FTP", _T("StoreMenu更新:") & _T("User取消"))
                    End If
                End If
            End If
        Else
            WriteLog(_T("未下載StoreMenu.txt"))
        End If
        Dim vStoreTCfile As String
        Dim vStoreTCOKfile As String
        Dim vProcResult As String

        vProcResult = ""
        ' The TC file of gOPDate is renamed to _OK whether ProcTCfile succeeds or fails, so a
        ' failed file is not retried on its own; both outcomes show a message.
        vStoreTCfile = vDir & "\TC" & FormatFS(gOPDate, "YYYYMMDD") & ".TXT"
        If FileExists(vStoreTCfile) Then
            If ProcTCfile(vStoreTCfile, vProcResult) = False Then
                vMsg = _T("類別更新檔處理錯誤") & vbCrLf
                vMsg = vMsg & _T("類別更新檔名: ") & vStoreTCfile
                frmMsg.ShowMsg(vMsg)
            Else
                vMsg = _T("注意! 已載入類別更新檔:") & vStoreTCfile
                vMsg = vMsg & vbCrLf & vProcResult
                frmMsg.ShowMsg(vMsg)
            End If
            vStoreTCOKfile = vDir & "\TC" & FormatFS(gOPDate, "YYYYMMDD") & "_OK.TXT"
            If FileExists(vStoreTCOKfile) Then
                Kill(vStoreTCOKfile)
            End If
            IO.File.Move(vStoreTCfile, vStoreTCOKfile)
        End If
        Dim vStorePCfile As String
        Dim vStorePCokFile As String
        ' PC files are handled twice, first under the plain date name and then under the
        ' store-suffixed name. Each is processed and renamed on its own, so either may be present.
        vStorePCfile = vDir & "\PC" & FormatFS(gOPDate, "YYYYMMDD") & ".TXT"
        vProcResult = ""
        If FileExists(vStorePCfile) Then
            If ProcPCfile(vStorePCfile, vProcResult) = False Then
                vMsg = _T("變價檔處理錯誤") & vbCrLf
                vMsg = vMsg & _T("變價檔名: ") & vStorePCfile
                frmMsg.ShowMsg(vMsg)
            Else
                vMsg = _T("注意! 已載入變價檔:") & vStorePCfile
                vMsg = vMsg & vbCrLf & vProcResult
                frmMsg.ShowMsg(vMsg)
            End If

            vStorePCokFile = vDir & "\PC" & FormatFS(gOPDate, "YYYYMMDD") & "_OK.TXT"
            If FileExists(vStorePCokFile) Then
                Kill(vStorePCokFile)
            End If
            IO.File.Move(vStorePCfile, vStorePCokFile)
        End If
        ' With gStoreID "001" this is PC<date>_001.TXT, which becomes PC<date>_001_OK.TXT
        ' afterwards.
        vStorePCfile = vDir & "\PC" & FormatFS(gOPDate, "YYYYMMDD") & "_" & gStoreID & ".TXT"
        vProcResult = ""
        If FileExists(vStorePCfile) Then
            If ProcPCfile(vStorePCfile, vProcResult) = False Then
                vMsg = _T("變價檔處理錯誤") & vbCrLf
                vMsg = vMsg & _T("變價檔名: ") & vStorePCfile
                frmMsg.ShowMsg(vMsg)
            Else
                vMsg = _T("注意! 已載入變價檔:") & vStorePCfile
                vMsg = vMsg & vbCrLf & vProcResult
                frmMsg.ShowMsg(vMsg)
            End If

            vStorePCokFile = vDir & "\PC" & FormatFS(gOPDate, "YYYYMMDD") & "_" & gStoreID & "_OK.TXT"
            If FileExists(vStorePCokFile) Then
                Kill(vStorePCokFile)
            End If
            IO.File.Move(vStorePCfile, vStorePCokFile)
        End If

        Dim vStoreCustfile As String
        Dim vCustLogDate As String
        Dim vCustFileDate As String
        Dim vProcCnt As Integer
        vStoreCustfile = vDir & "\Cust.TXT"
        ' CustFileDate holds the timestamp of the last Cust.txt that loaded. The comparison below
        ' is a string comparison, so an empty setting lets any file load.
        vCustLogDate = GetSetting("BK35", App.EXEName, "CustFileDate")
        vProcCnt = 0
        If chkAutoUpdateCust.Checked = True Then
            Dim vErrCnt As Integer = 0
            If FileExists(vStoreCustfile) Then
                vCustFileDate = FormatFS(FileDateTime(vStoreCustfile), "YYYY/MM/DD HH:mm:SS")
                ' A file stamp not greater than the saved one leaves the customer table untouched.
                If vCustFileDate <= vCustLogDate Then
                Else
                    vMsg = _T("找到更新客戶檔(Cust.txt)") & vbCrLf
                    vMsg = vMsg & _T("進行更新作業") & vbCrLf
                    vMsg = vMsg & _T("檔案日期") & ": " & vCustFileDate
                    frmMsg.ShowMsg(vMsg)
                    vMsg = _T(" 開始清除客戶主檔, 請勿執行其他作業!!")
                    DisplblMsg(lblMsg, vMsg)
                    DoEvents()

                    Dim vDelCnt As Integer = 0
                    ' The delete and the reload share one transaction. A failed load rolls back to
                    ' the old customers, and CustFileDate is saved only after the commit, so the
                    ' file is tried again on the next run.
                    goFC.BeginTrans()
                    vSQL = "DELETE FROM Cust "
                    goFC.Execute(vSQL, vDelCnt)
                    vMsg = _T(" 客戶主檔清除, 資料筆數: ") & CStr(vDelCnt)
                    DisplblMsg(lblMsg, vMsg)

                    If LoadText2DB(vStoreCustfile, "CUST", gCnt, vProcCnt, vErrCnt) = True Then
                        goFC.CommitTrans()
                        vMsg = "sCustFile: " & vProcCnt

                        WriteAPLog(App.EXEName, "Cust", vMsg)
                        If vErrCnt > 0 Then
                            vMsg = _T("    客戶主檔錯誤資料筆數: ") & vErrCnt
                            WriteAPLog(App.EXEName, "Cust", vMsg)
                        End If
                        DisplblMsg(lblMsg, vMsg)
                        SaveSetting("BK35", App.EXEName, "CustFileDate", vCustFileDate)
                    Else
                        goFC.RollbackTrans()
                        vMsg = _T(" 客戶主檔載入失敗, 處理資料筆數: ") & vProcCnt
                        DisplblMsg(lblMsg, vMsg)
                    End If
                End If
            Else
            End If
        Else
        End If
        Dim vStoreSSfile As String = ""
        vGetFiles.Clear()
        ' The result of this directory change is not checked. The pattern fetches SS files ending
        ' in this store's ID, and only the first fetched name is logged.
        vFTP.ChDir("/StoreSS")
        If vFTP.GetRenameFile(vDir, "SS*" & gStoreID & ".txt", vGetFiles, vErrMsg) = True Then
            For vII = 0 To vGetFiles.Count - 1
                If vGetFiles(vII) = "" Then Continue For
                fgGetList.AddItem(vGetFiles(vII))
            Next
        End If
        If vGetFiles.Count > 0 Then
            vMsg = _T("下載OK: ") & vGetFiles(0)
            WriteLog(vMsg)
            WriteAPLog("APSendHQ", _T("SS檔處理"), vMsg)
        Else
            vMsg = _T("沒有下載SS檔.")
            WriteLog(vMsg)
            WriteAPLog("APSendHQ", _T("SS檔處理"), vMsg)
        End If
        ' The SS file is loaded with the same loader as StoreMenu. It is renamed to _OK whether
        ' the load succeeds or fails.
        vStoreSSfile = vDir & "\SS" & FormatFS(gOPDate, "YYYYMMDD") & "_" & gStoreID & ".TXT"
        If FileExists(vStoreSSfile) Then
            vMsg = _T("載入SS檔: ") & vStoreSSfile
            WriteLog(vMsg)
            WriteAPLog("APSendHQ", _T("SS檔處理"), vMsg)
            If LoadStoreMenu(vStoreSSfile) = False Then
                vMsg = _T("分店設定SS檔處理錯誤") & vbCrLf
                vMsg = vMsg & _T("請與系統服務人員聯絡.") & vbCrLf
                vMsg = vMsg & _T("分店設定檔名: ") & vStoreSSfile
                frmMsg.ShowMsg(vMsg)
            Else
                vMsg = _T("載入SS檔: ") & vStoreSSfile & "=>OK"
                WriteLog(vMsg)
                WriteAPLog("APSendHQ", _T("SS檔處理"), vMsg)
                vMsg = _T("注意! 已載入分店設定SS檔:") & vStoreSSfile
                frmMsg.ShowMsg(vMsg)
            End If

            vStoreOKFile = vDir & "\SS" & FormatFS(gOPDate, "YYYYMMDD") & "_" & gStoreID & "_OK.TXT"
            If FileExists(vStoreOKFile) Then
                Kill(vStoreOKFile)
            End If
            IO.File.Move(vStoreSSfile, vStoreOKFile)
            vMsg = _T("檔案搬移: ") & vStoreOKFile
            WriteAPLog("APSendHQ", _T("SS檔處理"), vMsg)
        End If
        Dim vStoreXXfile As String = ""
        vGetFiles.Clear()
        vFTP.ChDir("/StoreSS")
        ' The XX fetch repeats the SS steps in /StoreSS for this store's XX files.
        If vFTP.GetRenameFile(vDir, "XX*" & gStoreID & ".txt", vGetFiles, vErrMsg) = True Then
            For vII = 0 To vGetFiles.Count - 1
                If vGetFiles(vII) = "" Then Continue For
                fgGetList.AddItem(vGetFiles(vII))
            Next
        End If
        If vGetFiles.Count > 0 Then
            vMsg = _T("下載OK: ") & vGetFiles(0)
            WriteLog(vMsg)
            WriteAPLog("APSendHQ", _T("XX檔處理"), vMsg)
        Else
            vMsg = _T("沒有下載XX檔.")
            WriteLog(vMsg)
            WriteAPLog("APSendHQ", _T("XX檔處理"), vMsg)
        End If
        ' The XX file of gOPDate is loaded by LoadStoreXXFile and then renamed to _OK, whatever
        ' the result.
        vStoreXXfile = vDir & "\XX" & FormatFS(gOPDate, "YYYYMMDD") & "_" & gStoreID & ".TXT"
        If FileExists(vStoreXXfile) Then
            vMsg = _T("載入XX檔: ") & vStoreXXfile
            WriteLog(vMsg)
            WriteAPLog("APSendHQ", _T("XX檔處理"), vMsg)
            If LoadStoreXXFile(vStoreXXfile) = False Then
                vMsg = _T("分店設定XX檔處理錯誤") & vbCrLf
                vMsg = vMsg & _T("請與系統服務人員聯絡.") & vbCrLf
                vMsg = vMsg & _T("分店設定檔名: ") & vStoreXXfile
                frmMsg.ShowMsg(vMsg)
            Else
                vMsg = _T("載入XX檔: ") & vStoreXXfile & "=>OK"
                WriteLog(vMsg)
                WriteAPLog("APSendHQ", _T("XX檔處理"), vMsg)
                vMsg = _T("注意! 已載入分店設定XX檔:") & vStoreXXfile
                frmMsg.ShowMsg(vMsg)
            End If

            vStoreOKFile = vDir & "\XX" & FormatFS(gOPDate, "YYYYMMDD") & "_" & gStoreID & "_OK.TXT"
            If FileExists(vStoreOKFile) Then
                Kill(vStoreOKFile)
            End If
            IO.File.Move(vStoreXXfile, vStoreOKFile)
            vMsg = _T("檔案搬移: ") & vStoreOKFile
            WriteLog(_T("XX檔處理") & vMsg)
        End If
        ' The purchase-order send is switched on by the AP7/AP601 AutoSendPO setting. Its folder
        ' defaults to DAT beside the program folder.
        If GetSetting("AP7", "AP601", "AutoSendPO") = "Y" Then
            Dim vSendDir As String
            vSendDir = GetSetting("AP7", "AP601", "txtSendDir", App.Path & "\..\DAT")
            Call SendPOFile(vSendDir)
        End If

        vMsg = _T("分店資料傳送完成")
        WriteLog(vMsg)
        WriteAPLog("APSendHQ", "FTP", _T("分店資料傳送完成"))
        ' The form is unlocked before the optional second-host send, so that handler runs with the
        ' form usable; endPrc then repeats these steps.
        cmdExec.Visible = True
        Me.Enabled = True
        Me.Cursor = Cursors.Default
        ' The LOG listing is refreshed into fgDDLog, or cleared to its header row when LOG is
        ' missing, before the second-host send is started.
        If chkSendHostIP2.Checked Then
            vLogDir = GetPath(txtDir.Text) & "\LOG"
            If DirExists(vLogDir) = False Then
                lblDDLog.Text = ""
                fgDDLog.Rows = 1
            Else
                lblDDLog.Text = vLogDir
                ListDirDDfiles(vLogDir, fgDDLog)
            End If
            cmdSendHost2_Click(sender, New System.EventArgs)
        End If
endPrc:
        ' Every step here runs with errors ignored. Rollback only matters when an error left a
        ' transaction open, and Close may meet a vFTP that early exits never created.
        On Error Resume Next
        goFC.RollbackTrans()
        vFTP.Close()
        cmdExec.Visible = True
        Me.Enabled = True
        Me.Cursor = Cursors.Default
        Exit Sub
errPrc:
        ' After the error is logged, execution resumes at endPrc for the same cleanup as a normal
        ' exit.
        ErrorProc("cmdExec_Click")
        Resume endPrc
        Resume Next
    End Sub

End Class
