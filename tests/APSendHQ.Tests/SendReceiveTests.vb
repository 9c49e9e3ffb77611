Imports System.Linq

''' <summary>
''' 傳送/接收 (cmdExec) and the 第2台FTP tab: one test a job through the main window, against the
''' loopback FTP server under TestEnv.FtpRoot, then the rules the jobs rest on.
''' </summary>
Public Class SendReceiveTests
    ''' <summary>
    ''' Shows the form inside a step-less Dialogs scope, so any message raised while the window
    ''' loads is answered with OK; DoEvents lets the pending paint and timer messages run before the
    ''' test goes on.
    ''' </summary>
    Private Shared Function Open() As fmAPSendHQ
        Dim loForm As New fmAPSendHQ
        Using New Dialogs()
            loForm.Show()
            Application.DoEvents()
        End Using
        Return loForm
    End Function

    ''' <summary>Presses 傳送/接收, answering its dialogs with paSteps (then OK).</summary>
    Private Shared Sub Run(ByVal poForm As fmAPSendHQ, ByVal ParamArray paSteps() As String)
        ' The Dialogs timer starts before the click, so it can tick inside the message loop of
        ' each modal dialog the job opens; the queued steps are used in order, and later dialogs
        ' just get OK.
        Using New Dialogs(paSteps)
            poForm.cmdExec.PerformClick()
        End Using
    End Sub

    ''' <summary>
    ''' Same as Run but for any button; used for the second-host tab and the port keypad.
    ''' </summary>
    Private Shared Sub Click(ByVal poButton As Button, ByVal ParamArray paSteps() As String)
        Using New Dialogs(paSteps)
            poButton.PerformClick()
        End Using
    End Sub

    ''' <summary>A file on the FTP server ("StoreGet/X.txt") or, with a full path, a local one.</summary>
    Private Shared Sub Put(ByVal psFile As String, ByVal ParamArray paLines() As String)
        ' A path without a leading slash is taken under the FTP root, so "StoreGet/X.txt" becomes
        ' FtpRoot/StoreGet/X.txt; the lines are joined with CRLF plus a final CRLF, so Put(f,
        ' "dd") writes "dd" & vbCrLf, which the upload test reads back.
        If Not psFile.StartsWith("/") Then psFile = FtpRoot & "/" & psFile
        IO.File.WriteAllText(psFile, String.Join(vbCrLf, paLines) & vbCrLf)
    End Sub

    Private Shared Function Has(ByVal psFile As String) As Boolean
        ' Uses the same rule as Put: a relative path means a file on the FTP server.
        If Not psFile.StartsWith("/") Then psFile = FtpRoot & "/" & psFile
        Return IO.File.Exists(psFile)
    End Function

    Private Shared Function Shown(ByVal psText As String) As Boolean
        ' Substring match over every dialog text recorded since the last Reset or Shown.Clear, so
        ' one call can find a message shown by either of two runs.
        Return Dialogs.Shown.Exists(Function(s) s.Contains(psText))
    End Function

    Private Shared Function LogDir() As String
        ' LOG is the sibling of DAT; GetFullPath folds the "/.." so the path can be listed and
        ' compared.
        Return IO.Path.GetFullPath(DatDir & "/../LOG")
    End Function

    Private Shared Function Grid(ByVal poGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal piCol As Integer) As String
        Dim loCells As New List(Of String)
        ' Row 0 is the header row and is skipped, so three data rows give "a|b|c", and a grid with
        ' only its header gives an empty string.
        For liRow As Integer = 1 To poGrid.Rows - 1
            loCells.Add(poGrid(liRow, piCol))
        Next
        Return String.Join("|", loCells)
    End Function

    ' ---------------------------------------------------------------- the jobs of 傳送/接收

    <Fact>
    Public Sub UploadSendsEachListedFileAndMovesItToLog()
        TestEnv.Reset()
        Put(DatDir & "/DD20261215_001.txt", "dd")
        Put(DatDir & "/../EXE/ADD1.txt", "added")
        Put(DatDir & "/../EXE/DONGLE1.txt", "key")
        Dim loForm As fmAPSendHQ = Open()
        loForm.txtDir.Text = "C:\BK35\DAT"   ' the default folder, under the working folder
        ' Column 0 takes the path and the trailing tab leaves column 1, the status cell, empty for
        ' the run to fill.
        loForm.fgList.AddItem(DatDir & "/../EXE/ADD1.txt" & vbTab)
        loForm.fgList.AddItem("DDGONE.txt" & vbTab)
        loForm.fgList.AddItem(DatDir & "/../EXE/DONGLE1.txt" & vbTab)
        Run(loForm)
        ' Row 1 is the DD file the form listed from DAT when it opened, and rows 2 to 4 are the
        ' three added here; only the name with no file behind it is marked as missing.
        Assert.Equal("上傳OK|上傳OK|檔案不存在|上傳OK", Grid(loForm.fgList, 1))
        Assert.Equal("dd" & vbCrLf, IO.File.ReadAllText(FtpRoot & "/StoreUp/DD20261215_001.txt"))
        Assert.True(Has("StoreUp/ADD1.txt") And Has("StoreUp/DONGLE1.txt"))
        ' The DD file is moved from DAT to LOG after upload, while ADD1, listed from the EXE
        ' folder, is expected to stay where it was.
        Assert.False(Has(DatDir & "/DD20261215_001.txt"))
        Assert.True(Has(LogDir() & "/DD20261215_001.txt"))
        Assert.True(Has(DatDir & "/../EXE/ADD1.txt"))
        Assert.Equal("", ErrFile())
        loForm.Close()
    End Sub

    <Fact>
    Public Sub UploadKeepsFilesWhenNoClearAndDeletesThemWithDoNotGenDDFile()
        TestEnv.Reset()
        Put(DatDir & "/DD20261215_001.txt", "dd")
        Dim loForm As fmAPSendHQ = Open()
        ' With NoClear checked the uploaded file must stay in DAT.
        loForm.chkNoClear.Checked = True
        Run(loForm)
        Assert.True(Has("StoreUp/DD20261215_001.txt"))
        Assert.True(Has(DatDir & "/DD20261215_001.txt"))
        loForm.chkNoClear.Checked = False
        ' On the second run the same file is still in DAT; with this parameter it is expected to
        ' be deleted rather than moved, so LOG stays empty.
        SetParamValue("DoNotGenDDFile", "y")
        Run(loForm)
        Assert.Equal("上傳OK", loForm.fgList(1, 1))
        Assert.False(Has(DatDir & "/DD20261215_001.txt"))
        Assert.False(Has(LogDir() & "/DD20261215_001.txt"))
        loForm.Close()
    End Sub

    <Fact>
    Public Sub DownloadFetchesTextFilesAndProgramsAndPdfs()
        TestEnv.Reset()
        Put("StoreGet/NEWS.txt", "n")
        Put("StoreGet/MENUITEM.TXT", "m")
        Put("StoreGet/APSendHQ.EXE", "x")
        Put("StoreGet/Manual.pdf", "p")
        Dim loForm As fmAPSendHQ = Open()
        ' The menu-load button is expected hidden until a run has fetched a menu file.
        Assert.False(loForm.cmdLoadMenu.Visible)
        loForm.chkUpdateEXE.Checked = True
        loForm.chkDownloadPDF.Checked = True
        Run(loForm)
        ' Column 0 holds a heading row before each group: text files go to DAT, the program file
        ' goes to EXE and PDFs go to DAT, each group fetched only when its checkbox allows.
        Assert.Equal("下載更新檔案(存入DAT目錄)|MENUITEM.TXT|NEWS.txt|程式更新檔(存入EXE目錄)|APSendHQ.EXE|下載PDF檔案(存入DAT目錄)|Manual.pdf", Grid(loForm.fgGetList, 0))
        Assert.True(Has(DatDir & "/NEWS.txt") And Has(DatDir & "/MENUITEM.TXT") And Has(DatDir & "/Manual.pdf"))
        Assert.True(Has(DatDir & "/../EXE/APSendHQ.EXE"))
        Assert.True(loForm.cmdLoadMenu.Visible)
        loForm.Close()
    End Sub

    <Fact>
    Public Sub PromoFileReloadsPromoL2()
        TestEnv.Reset()
        ' The row from before the run must be gone afterwards, which shows the file replaces the
        ' table rather than adding to it.
        goFC.Execute("INSERT INTO PromoL2 (PromoNo) VALUES ('OLD')")
        ' The first line is a header; the quoted field keeps its comma and loses its quotes,
        ' giving "Tea, green".
        Put("StoreGet/PP20261215.txt", "PromoNo,ItemName,Price", "P1,Cola,25", "P2,'Tea, green',30")
        Dim loForm As fmAPSendHQ = Open()
        Run(loForm)
        Assert.Equal("P1:Cola:25 P2:Tea, green:30", Scalar("SELECT string_agg(PromoNo || ':' || ItemName || ':' || Price::int, ' ' ORDER BY PromoNo) FROM PromoL2"))
        Assert.False(Has(DatDir & "/PP20261215.txt"))
        ' The loaded file is expected renamed in DAT to its base name plus _OK with an upper-case
        ' extension.
        Assert.True(Has(DatDir & "/PP20261215_OK.TXT"))
        loForm.Close()
    End Sub

    <Fact>
    Public Sub UserFileAddsAndUpdatesUsersOncePerFileName()
        TestEnv.Reset()
        ' U1 already exists, so USER1 must update it and add U2; USER2 is already marked OK under
        ' USERLIST, so U3 must never appear.
        Sql(MENU_DB, "INSERT INTO ID_User VALUES ('G1','U1','Old','pw','')")
        Put("StoreGet/USER1.txt", "GrpID,UserID,UserName,UserPwd,Remark", "'G1','U1','New','pw',''", "'G2','U2','Lin, Mei','p2','r'")
        Put("StoreGet/USER2.txt", "GrpID,UserID,UserName,UserPwd,Remark", "'G3','U3','Done','p3',''")
        SaveSetting("BKSENDBHQ", "USERLIST", "USER2.txt", "OK")
        Dim loForm As fmAPSendHQ = Open()
        Run(loForm)
        ' Sql opens its own connection to the menu database and returns a result whose first
        ' column of the first row is read here.
        Assert.Equal("U1:G1:New U2:G2:Lin, Mei", Sql(MENU_DB, "SELECT string_agg(UserID || ':' || GrpID || ':' || UserName, ' ' ORDER BY UserID) FROM ID_User")(0))
        Assert.Equal("OK", GetSetting("BKSENDBHQ", "USERLIST", "USER1.txt"))
        loForm.Close()
    End Sub

    <Fact>
    Public Sub MatOrderFileBecomesMatIORowsForSTL()
        TestEnv.Reset()
        ' This customer setting selects the path that turns MATORDER.TXT into MatIO rows.
        gvCustApp = "STL"
        goFC.Execute("INSERT INTO MatList (MatNo, MatName, MatType, MatUnit, MatPrice) VALUES ('M01','木耳','A','kg',12.5)")
        ' Lines for store 002 are expected to be dropped; a name found in MatList takes its MatNo
        ' and price (12.5), an unknown name gets an empty MatNo and price 0, and the fifth field
        ' "1" turns the number suffix "-H0" into "-H01".
        Put("StoreGet/MATORDER.TXT", "001,2026/12/15,木耳,30", "002,2026/12/15,木耳,99", "001,2026/12/15,'香菇',5,1", "001,2026/12/15,蔥,2")
        Dim loForm As fmAPSendHQ = Open()
        Run(loForm)
        Assert.Equal("261215-H0:M01:木耳:30:12.5 261215-H01::香菇:5:0 261215-H0::蔥:2:0", Scalar("SELECT string_agg(MatIONo || ':' || coalesce(MatNo, '') || ':' || MatName || ':' || InQty::int || ':' || MatPrice::float, ' ' ORDER BY RNo) FROM MatIO"))
        loForm.Close()
    End Sub

    <Fact>
    Public Sub StoreMenuFileReplacesTablesOnceConfirmed()
        TestEnv.Reset()
        goFC.Execute("INSERT INTO Shift (ShiftID) VALUES ('Z')")
        Put("StoreGet/StoreMenu.TXT", "FILEDATE,2026/12/14 10:00:00", "TABLECSV,Shift", "ShiftID,ShiftName,TimeB,TimeE",
            "#A#,#早班#,#08:00#,#16:00#", "#B#,#晚班#,,", "TABLECSV,RptTimeSet", "TimeNo,TimeB,TimeE,Dscp", "1,#10:00#,#14:00#,#午餐#")
        Dim loForm As fmAPSendHQ = Open()
        ' The load asks a yes/no question before replacing tables; cmdYes answers it.
        Run(loForm, "cmdYes")
        Assert.True(Shown("要進行更新作業嗎"))
        Assert.Equal("A:早班:08:00 B:晚班:-", Scalar("SELECT string_agg(ShiftID || ':' || ShiftName || ':' || coalesce(TimeB, '-'), ' ' ORDER BY ShiftID) FROM Shift"))
        Assert.Equal("1:午餐", Scalar("SELECT string_agg(TimeNo || ':' || Dscp, ' ') FROM RptTimeSet"))
        Dim lsLast As String = ""
        ' After a load, the parameter LastFileDate holds the file's FILEDATE.
        GetParamValue("LastFileDate", lsLast)
        Assert.Equal("2026/12/14 10:00:00", lsLast)
        ' The loaded file is renamed in DAT with the operating date and _OK added.
        Assert.True(Has(DatDir & "/StoreMenu_20261215_OK.TXT"))
        Assert.False(Has(DatDir & "/StoreMenu.TXT"))

        ' The same file again, then a newer one with 不更新總公司下載資料 checked: each goes to LOG unloaded.
        goFC.Execute("DELETE FROM Shift")
        ' Cleared so that the Assert.Empty after the loop sees only what these two runs showed.
        Dialogs.Shown.Clear()
        For Each lsDate As String In {"2026/12/14 10:00:00", "2026/12/15 10:00:00"}
            ' The LOG copy from the last round is deleted, so the check below shows that this
            ' round moved the file.
            IO.File.Delete(LogDir() & "/StoreMenu.TXT")
            Put("StoreGet/StoreMenu.TXT", "FILEDATE," & lsDate, "TABLECSV,Shift", "ShiftID", "#C#")
            ' cmdNo is queued but never used: the first file's date equals LastFileDate, and the
            ' second run has chkNoUpdateMenu set, so no question may appear at all.
            Run(loForm, "cmdNo")
            Assert.True(Has(LogDir() & "/StoreMenu.TXT"))
            Assert.False(Has(DatDir & "/StoreMenu.TXT"))
            ' Set at the end of the first pass, so it only applies to the second, newer file.
            loForm.chkNoUpdateMenu.Checked = True
        Next
        Assert.Empty(Dialogs.Shown)
        Assert.Equal("0", Scalar("SELECT count(*) FROM Shift"))
        Assert.Equal("", ErrFile())

        ' A line that can't be inserted leaves every table of the file as it was.
        loForm.chkNoUpdateMenu.Checked = False
        goFC.Execute("INSERT INTO Shift (ShiftID) VALUES ('Z')")
        ' The second data line has two fields against a one-column header; the expected result
        ' shows that even the earlier clearing of Shift is undone.
        Put("StoreGet/StoreMenu.TXT", "FILEDATE,2026/12/16 10:00:00", "TABLECSV,Shift", "ShiftID", "#C#", "#D#,#晚班#")
        Run(loForm, "cmdYes")
        Assert.Equal("Z", Scalar("SELECT string_agg(ShiftID, ' ') FROM Shift"))
        loForm.Close()
    End Sub

    <Fact>
    Public Sub TypeAndPriceFilesReplaceTypesAndRepriceItems()
        TestEnv.Reset()
        ' Type 12 and its item exist only to be removed; item 7 of type 11 must also vanish once
        ' the file's MENUITEM section is loaded.
        goFC.Execute("INSERT INTO MenuType (TypeNo, TypeName) VALUES (11,'Old'),(12,'Gone');" &
                     "INSERT INTO MenuItem (TypeNo, ItemNo, ItemName, Price1) VALUES (11,7,'Old',1),(12,1,'GoneItem',1)")
        ' "*DELETE*" as a type name removes type 12; a second MENUTYPE section later adds 13
        ' without clearing 11, and the apostrophe in "Kid's" must be stored as is.
        Put("StoreGet/TC20261215.TXT", "TABLECSV,MENUTYPE", "TypeNo,TypeName,CtrlFlag", "11,#Pizza#,#Y#", "12,*DELETE*,",
            "TABLECSV,MENUITEM", "TypeNo,ItemNo,ItemName,ItemType,Price1", "11,1,#Supreme#,#A#,300", "11,2,#Hawaii#,#A#,280",
            "TABLECSV,MENUTYPE", "TypeNo,TypeName", "13,#Kid's#")
        Dim lsHead As String = "TypeNo,ItemNo,ItemName,ItemType,Price1,Price2,Price3,KPtype,OpenCode,ItemCode,Remark,CtrlFlag,AvailTime"
        ' Supreme is repriced from 300 to 320, while Veggie, whose name is not yet in MenuItem, is
        ' added with the next item number, 3, even though its line says 1; the _001 file then
        ' reprices Hawaii from 280 to 290.
        Put("StoreGet/PC20261215.TXT", lsHead, "11,1,'Supreme','A',320,0,0,'K','','S01','','',''", "11,1,'Veggie','A',250,0,0,'K','','V01','','',''")
        Put("StoreGet/PC20261215_001.TXT", lsHead, "11,2,'Hawaii','A',290,0,0,'K','','H01','','',''")
        Dim loForm As fmAPSendHQ = Open()
        Run(loForm)
        Assert.Equal("11:Pizza 13:Kid's", Scalar("SELECT string_agg(TypeNo || ':' || TypeName, ' ' ORDER BY TypeNo) FROM MenuType"))
        Assert.Equal("1:Supreme:320 2:Hawaii:290 3:Veggie:250", Scalar("SELECT string_agg(ItemNo || ':' || ItemName || ':' || Price1::int, ' ' ORDER BY ItemNo) FROM MenuItem"))
        ' Three types changed: 11 renamed, 12 deleted and 13 added.
        Assert.True(Shown("已載入類別更新檔") And Shown("異動類別數: 3"))
        Assert.True(Shown("已載入變價檔") And Shown("PC20261215_001.TXT"))
        For Each lsName As String In {"TC20261215", "PC20261215", "PC20261215_001"}
            Assert.True(Has(DatDir & "/" & lsName & "_OK.TXT"))
            Assert.False(Has(DatDir & "/" & lsName & ".TXT"))
        Next
        Assert.Equal("", ErrFile())
        loForm.Close()
    End Sub

    <Fact>
    Public Sub CustFileReloadsCustWhenNewerThanTheLastOne()
        TestEnv.Reset()
        goFC.Execute("INSERT INTO Cust (CustNo) VALUES ('C9')")
        Put("StoreGet/Cust.TXT", "CustNo,CustName,Tel", "C1,Amy,123", "C2,Bob,456")
        ' A stored CustFileDate later than any file means the first run must leave Cust untouched.
        SaveSetting("BK35", App.EXEName, "CustFileDate", "9999/12/31 00:00:00")
        Dim loForm As fmAPSendHQ = Open()
        loForm.chkAutoUpdateCust.Checked = True
        Run(loForm)
        Assert.Equal("C9", Scalar("SELECT string_agg(CustNo, ' ') FROM Cust"))
        ' An older stored date lets the second run reload Cust, removing C9, and write a new date
        ' back.
        SaveSetting("BK35", App.EXEName, "CustFileDate", "2000/01/01 00:00:00")
        Run(loForm)
        Assert.Equal("C1:Amy C2:Bob", Scalar("SELECT string_agg(CustNo || ':' || CustName, ' ' ORDER BY CustNo) FROM Cust"))
        Assert.True(Shown("找到更新客戶檔"))
        Assert.NotEqual("2000/01/01 00:00:00", GetSetting("BK35", App.EXEName, "CustFileDate"))
        loForm.Close()
    End Sub

    <Fact>
    Public Sub StoreSSAndXXFilesAreFetchedOnceLoadedAndRenamed()
        TestEnv.Reset()
        ' xxCode starts with codes 1 and 2 of Pay, so the XX file can be seen updating one row,
        ' keeping one and adding one.
        goFC.Execute("INSERT INTO Shift (ShiftID) VALUES ('Z'); INSERT INTO xxCode VALUES ('Pay','1','Old',''),('Pay','2','Keep','')")
        Put("StoreSS/SS20261215_001.TXT", "TABLECSV,XXCodeType", "CodeType,Dscp", "#Pay#,#付款#", "#Tip#,#Chef's#", "TABLECSV,Shift", "ShiftID", "#N#")
        ' Unlike the SS file, the XX file has a plain header and is merged: code 1 becomes Cash, 3
        ' is added and 2 keeps its text.
        Put("StoreSS/XX20261215_001.TXT", "CodeType,Code,Dscp", "Pay,1,Cash", "Pay,3,Card")
        ' Only the _001 files are expected to be fetched: this one stays on the server under its
        ' own name, and its Shift row never appears.
        Put("StoreSS/SS20261215_002.TXT", "TABLECSV,Shift", "ShiftID", "#Y#")
        Dim loForm As fmAPSendHQ = Open()
        Run(loForm)
        Assert.Equal("Pay:付款 Tip:Chef's", Scalar("SELECT string_agg(CodeType || ':' || Dscp, ' ' ORDER BY CodeType) FROM XXCodeType"))
        Assert.Equal("N", Scalar("SELECT string_agg(ShiftID, ' ') FROM Shift"))
        Assert.Equal("1:Cash 2:Keep 3:Card", Scalar("SELECT string_agg(Code || ':' || Dscp, ' ' ORDER BY Code) FROM xxCode"))
        ' Fetched files get ".OK" appended on the server; an ordinal sort keeps the joined string
        ' fixed.
        Assert.Equal("SS20261215_001.TXT.OK SS20261215_002.TXT XX20261215_001.TXT.OK", String.Join(" ", IO.Directory.GetFiles(FtpRoot & "/StoreSS").Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal)))
        Assert.True(Has(DatDir & "/SS20261215_001_OK.TXT") And Has(DatDir & "/XX20261215_001_OK.TXT"))
        Assert.Contains("SS20261215_001.TXT", Grid(loForm.fgGetList, 0))
        Assert.True(Shown("已載入分店設定SS檔") And Shown("已載入分店設定XX檔"))
        Assert.Equal("", ErrFile())
        loForm.Close()
    End Sub

    <Fact>
    Public Sub AutoSendPOSendsOrderFilesAndMovesThemToLog()
        TestEnv.Reset()
        Put(DatDir & "/PO20261215_001.txt", "po")
        Put(DatDir & "/PT20261215_001.txt", "pt")
        Put(DatDir & "/PO20261215_002.txt", "failed")
        IO.Directory.CreateDirectory(FtpRoot & "/StoreUp/PO20261215_002.txt")   ' the server refuses it
        ' AutoSendPO and the send folder are read from the AP7/AP601 settings; PO and PT files in
        ' that folder are sent during the run.
        SaveSetting("AP7", "AP601", "AutoSendPO", "Y")
        SaveSetting("AP7", "AP601", "txtSendDir", "C:\BK35\DAT")
        Dim loForm As fmAPSendHQ = Open()
        Run(loForm)
        For Each lsName As String In {"PO20261215_001.txt", "PT20261215_001.txt"}
            Assert.True(Has("StoreUp/" & lsName))
            Assert.True(Has(LogDir() & "/" & lsName))
            Assert.False(Has(DatDir & "/" & lsName))
        Next
        ' A failed upload must leave the file in DAT and never copy it to LOG.
        Assert.True(Has(DatDir & "/PO20261215_002.txt"))
        Assert.False(Has(LogDir() & "/PO20261215_002.txt"))
        loForm.Close()
    End Sub

    <Fact>
    Public Sub SendHostIP2SendsTheLogFolderAfterTheRun()
        TestEnv.Reset()
        Put(DatDir & "/DD20261215_001.txt", "dd")
        Dim loForm As fmAPSendHQ = Open()
        ' After the main run the LOG folder is sent to the second host (the same loopback server
        ' here), each file is expected to be removed from LOG, and its status is shown in fgDDLog.
        loForm.chkSendHostIP2.Checked = True
        Run(loForm)
        Assert.True(Has("StoreUp/DD20261215_001.txt"))
        Assert.Equal("上傳OK", Grid(loForm.fgDDLog, 1))
        Assert.Empty(IO.Directory.GetFiles(LogDir()))
        ' The form must be enabled again, with the exec button visible, once the run ends.
        Assert.True(loForm.cmdExec.Visible And loForm.Enabled)
        loForm.Close()
    End Sub

    ' The program starts Ping through the process's own environment, which only libc's setenv changes.
    <Runtime.InteropServices.DllImport("libc")>
    Private Shared Function setenv(ByVal psName As String, ByVal psValue As String, ByVal piOverwrite As Integer) As Integer
    End Function

    <Fact>
    Public Sub PingFirstPingsTheHostBeforeConnecting()
        TestEnv.Reset()
        ' DatDir is work/C:/BK35/DAT, so three levels up is the work folder, and the fake Ping
        ' lands in work/bin.
        Dim lsBin As String = IO.Path.GetFullPath(DatDir & "/../../../bin")
        IO.Directory.CreateDirectory(lsBin)
        ' The script writes its arguments to the args file instead of pinging, so the test sees
        ' what the program passed.
        IO.File.WriteAllText(lsBin & "/Ping", "#!/bin/sh" & vbLf & "printf '%s' ""$*"" > " & lsBin & "/args" & vbLf)
        ' Without the execute bit the shell could not run the script found on PATH.
        System.Diagnostics.Process.Start("chmod", "+x " & lsBin & "/Ping").WaitForExit()
        Dim lsPath As String = Environment.GetEnvironmentVariable("PATH")
        ' Prepended so the fake Ping is found first; the Finally block restores PATH for later
        ' tests even when an assert fails.
        setenv("PATH", lsBin & ":" & lsPath, 1)
        Try
            Dim loForm As fmAPSendHQ = Open()
            loForm.chkPingFirst.Checked = True
            Run(loForm)
            ' The program is expected to pass a count option of 7 and the configured host.
            Assert.Equal("-n 7 127.0.0.1", Trim(IO.File.ReadAllText(lsBin & "/args")))
            loForm.Close()
        Finally
            setenv("PATH", lsPath, 1)
        End Try
    End Sub

    <Fact>
    Public Sub RunStopsOnMissingFolderOrHostOrServer()
        TestEnv.Reset()
        Dim loForm As fmAPSendHQ = Open()
        ' Each case gives the folder, the host and the expected lblMsg text: an empty folder, a
        ' folder that does not exist, and a blank host.
        For Each lsCase As String() In {({"", "127.0.0.1", "請先選擇目錄"}), ({DatDir & "/NONE", "127.0.0.1", "選擇目錄錯誤"}), ({DatDir, " ", "未設定FTP主機IP"})}
            loForm.txtDir.Text = lsCase(0)
            loForm.txtFtpHostIP.Text = lsCase(1)
            Run(loForm)
            Assert.Equal(lsCase(2), loForm.lblMsg.Text)
            Assert.True(loForm.cmdExec.Visible And loForm.Enabled)
        Next
        loForm.txtFtpHostIP.Text = "127.0.0.1"
        ' SendDir and then GetDir are set to a missing folder one at a time, and each is put back
        ' before the next, so only one is wrong per run.
        For Each lsDir As String In {"SendDir", "GetDir"}
            SaveSetting("BKSendBHQ", "FTP", lsDir, "NoSuch" & lsDir)
            Run(loForm)
            Assert.True(Shown("無法CD到目錄:NoSuch" & lsDir))
            Assert.True(loForm.cmdExec.Visible And loForm.Enabled)
            SaveSetting("BKSendBHQ", "FTP", lsDir, If(lsDir = "SendDir", "StoreUp", "StoreGet"))
        Next
        ' Nothing listens on port 1, so opening the server must fail; the setting is left as is,
        ' because the next Reset wipes all settings.
        SaveSetting("BKSendBHQ", "FTP", "FtpPort", "1")
        Run(loForm)
        Assert.True(Shown("無法開啟FTP 伺服器"))
        Assert.True(loForm.cmdExec.Visible And loForm.Enabled)
        loForm.Close()
    End Sub

    ' ---------------------------------------------------------------- the 第2台FTP tab

    <Fact>
    Public Sub SecondHostTabSavesAddressAndTakesPortFromKeypad()
        TestEnv.Reset()
        Dim loForm As fmAPSendHQ = Open()
        loForm.TabPage.SelectedTab = loForm.pag5
        ' The surrounding spaces must be trimmed before the address is saved.
        loForm.txtHostIP2.Text = " 127.0.0.1 "
        loForm.txtFtpPort2.Text = "2199"
        Click(loForm.cmdSetFTP2)
        Assert.Equal("127.0.0.1", GetSetting("BKSendBHQ", "FTP", "HostIP2"))
        Assert.Equal("2199", GetSetting("BKSendBHQ", "FTP", "FtpPort2"))
        Assert.Equal("寫入完成", loForm.lblMsg.Text)
        ' The first step sets the keypad's text and the second presses OK; a non-integer is
        ' rejected with a message and the port stays 2199.
        Click(loForm.cmdFtpPort2, "txtInput=21.5", "cmdOK")
        Assert.True(Shown("連接埠不可有非數字的字元"))
        Assert.Equal("2199", loForm.txtFtpPort2.Text)
        ' An accepted value is shown in the box and saved at once, without pressing cmdSetFTP2.
        Click(loForm.cmdFtpPort2, "txtInput=2121", "cmdOK")
        Assert.Equal("2121", loForm.txtFtpPort2.Text)
        Assert.Equal("2121", GetSetting("BKSendBHQ", "FTP", "FtpPort2"))
        loForm.Close()
    End Sub

    <Fact>
    Public Sub SecondHostSendsLogFilesOrReportsWhatIsMissing()
        TestEnv.Reset()
        Put(LogDir() & "/DD20261214_001.txt", "dd")
        Dim loForm As fmAPSendHQ = Open()
        loForm.TabPage.SelectedTab = loForm.pag5
        ' Opening the tab lists the files found in LOG in fgDDLog.
        Assert.Equal("DD20261214_001.txt", Grid(loForm.fgDDLog, 0))
        Click(loForm.cmdSendHost2)
        Assert.Equal("上傳OK", loForm.fgDDLog(1, 1))
        Assert.True(Has("StoreUp/DD20261214_001.txt"))
        Assert.False(Has(LogDir() & "/DD20261214_001.txt"))
        Assert.True(loForm.cmdSendHost2.Visible)

        For Each lsCase As String() In {({"", "127.0.0.1", "StoreUp", "傳送目錄錯誤"}), ({LogDir() & "/NONE", "127.0.0.1", "StoreUp", "傳送目錄不存在"}),
                                        ({LogDir(), "127.0.0.1", "", "上傳目錄錯誤"}), ({LogDir(), " ", "StoreUp", "未設定FTP主機IP"})}
            loForm.lblDDLog.Text = lsCase(0)
            loForm.txtHostIP2.Text = lsCase(1)
            SaveSetting("BKSendBHQ", "FTP", "SendDir", lsCase(2))
            Click(loForm.cmdSendHost2)
            Assert.Equal(lsCase(3), loForm.lblMsg.Text)
            Assert.True(loForm.cmdSendHost2.Visible)
        Next
        Assert.Empty(Dialogs.Shown)
        loForm.Close()
    End Sub

    ' ---------------------------------------------------------------- the rules the jobs rest on

    <Fact>
    Public Sub ProcPCfileChecksTheHeaderAndSkipsBadLines()
        TestEnv.Reset()
        goFC.Execute("INSERT INTO MenuType (TypeNo, TypeName) VALUES (11,'Pizza');" &
                     "INSERT INTO MenuItem (TypeNo, ItemNo, ItemName, ItemCode, Price1) VALUES (11,1,'Supreme','S01',300),(11,2,'Hawaii','H01',280)")
        Dim lsFile As String = DatDir & "/PC.TXT", lsMsg As String = ""
        ' A header whose columns differ from the full PC layout must be rejected with False.
        Put(lsFile, "TypeNo,ItemName,ItemNo", "11,'Supreme',1")
        Assert.False(ProcPCfile(lsFile, lsMsg))
        Dim lsHead As String = "TypeNo,ItemNo,ItemName,ItemType,Price1,Price2,Price3,KPtype,OpenCode,ItemCode,Remark,CtrlFlag,AvailTime"
        ' A line of only five fields, an unknown type 99 and an item number 0 are each skipped;
        ' the file still returns True but reports 0 changed items, and Supreme keeps 300.
        Put(lsFile, lsHead, "11,1,'Supreme','A',350", "99,1,'Ghost','A',1,0,0,'','','G01','','',''", "11,0,'Hawaii','A',0,0,0,'','','','','',''")
        Assert.True(ProcPCfile(lsFile, lsMsg))
        Assert.Equal("異動品項數: 0", lsMsg)
        Assert.Equal("1:Supreme:300", Scalar("SELECT string_agg(ItemNo || ':' || ItemName || ':' || Price1::int, ' ' ORDER BY ItemNo) FROM MenuItem"))

        ' TALNONOR: an item code finds its row whatever its name; an unknown code is added.
        gvCustApp = "TALNONOR"
        ' Under this setting, item code S01 finds item 1 and renames it, and the unknown code T01
        ' is added with its own number, 5.
        Put(lsFile, lsHead, "11,1,'Supreme Plus','A',360,0,0,'','','S01','','',''", "11,5,'Tuna','A',200,0,0,'','','T01','','',''")
        Assert.True(ProcPCfile(lsFile, lsMsg))
        Assert.Equal("1:Supreme Plus:360 5:Tuna:200", Scalar("SELECT string_agg(ItemNo || ':' || ItemName || ':' || Price1::int, ' ' ORDER BY ItemNo) FROM MenuItem"))
    End Sub

    <Fact>
    Public Sub CanUpdateDataOnlyForAFileNewerThanLastFileDate()
        TestEnv.Reset()
        ' The form is never shown; its methods are called directly.
        Dim loForm As New fmAPSendHQ, lsDate As String = ""
        Dim lsFile As String = DatDir & "/StoreMenu.TXT"
        Put(lsFile, "FILEDATE,2026/12/14 10:00:00", "TABLECSV,Shift")
        ' With no LastFileDate stored the file counts as newer, and its FILEDATE comes back
        ' through the ByRef argument.
        Assert.True(loForm.CanUpdateData(lsFile, lsDate))
        Assert.Equal("2026/12/14 10:00:00", lsDate)
        ' An equal or later stored date gives False and an earlier one gives True, so a file is
        ' loaded only when strictly newer.
        For Each lsCase As String() In {({"2026/12/14 10:00:00", "False"}), ({"2026/12/15 00:00:00", "False"}), ({"2026/12/13 23:59:59", "True"})}
            SetParamValue("LastFileDate", lsCase(0))
            Assert.Equal(CBool(lsCase(1)), loForm.CanUpdateData(lsFile, lsDate))
        Next
        ' A missing file gives False.
        Assert.False(loForm.CanUpdateData(DatDir & "/NONE.TXT", lsDate))
        loForm.Dispose()
    End Sub

    <Fact>
    Public Sub ValidateArrayJoinsQuotedFieldsHoldingCommas()
        TestEnv.Reset()
        Dim loForm As New fmAPSendHQ
        ' Split yields seven pieces, "'a", "b", "c'", "'d'", "e", "'f", "g'", which ValidateArray
        ' must rejoin into four fields, quotes kept; only the first four are compared.
        Dim laFields As Object = Split("'a,b,c','d',e,'f,g'", ",")
        Assert.True(loForm.ValidateArray(laFields))
        Assert.Equal({"'a,b,c'", "'d'", "e", "'f,g'"}, CType(laFields, String()).Take(4).ToArray)
        loForm.Dispose()
    End Sub

    <Fact>
    Public Sub LoadMatOrderReplacesQuantitiesAndStopsOnAShortLine()
        TestEnv.Reset()
        Dim loForm As New fmAPSendHQ
        Dim lsFile As String = DatDir & "/MATORDER.TXT"
        Put(lsFile, "001,2026/12/15,木耳,30")
        loForm.LoadMatOrder(lsFile)
        Put(lsFile, "001,2026/12/15,木耳,40")
        ' Loading the same store, date and name twice replaces the quantity (30 becomes 40) rather
        ' than adding a row.
        loForm.LoadMatOrder(lsFile)
        Assert.Equal("木耳:40", Scalar("SELECT string_agg(MatName || ':' || InQty::int, ' ') FROM MatIO"))
        ' The second line has only three fields; the count must still be one afterwards.
        Put(lsFile, "001,2026/12/15,香菇,5", "001,2026/12/15,蔥")
        loForm.LoadMatOrder(lsFile)
        Assert.Equal("1", Scalar("SELECT count(*) FROM MatIO"))
        loForm.Dispose()
    End Sub

    <Fact>
    Public Sub FitsFTPMatchesPatternsWithoutCaseAndRenamesWhatItFetches()
        TestEnv.Reset()
        ' The names differ in case and suffix: the pattern must match the first two and not the
        ' _002 file.
        Put("StoreSS/ss1_001.TXT", "1")
        Put("StoreSS/SS2_001.txt", "2")
        Put("StoreSS/SS3_002.txt", "3")
        Dim loFTP As New FitsFTP, loGot As New List(Of String), lsErr As String = ""
        ' ChDir takes a path from the FTP root.
        Assert.True(loFTP.Open() And loFTP.ChDir("/StoreSS"))
        Assert.True(loFTP.GetRenameFile(DatDir, "SS*001.txt", loGot, lsErr))
        Assert.Equal({"SS2_001.txt", "ss1_001.TXT"}, loGot.OrderBy(Function(f) f, StringComparer.Ordinal).ToArray)
        Assert.True(Has(DatDir & "/ss1_001.TXT") And Has("StoreSS/ss1_001.TXT.OK") And Has("StoreSS/SS3_002.txt"))
        loGot.Clear()
        ' Fetched files now end in ".OK" on the server, so a second call must find nothing yet
        ' still return True.
        Assert.True(loFTP.GetRenameFile(DatDir, "SS*001.txt", loGot, lsErr))
        Assert.Empty(loGot)
    End Sub
End Class
