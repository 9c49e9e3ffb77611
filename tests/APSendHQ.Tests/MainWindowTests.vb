''' <summary>
''' The main window's jobs besides 傳送/接收: start-up, folders, FTP settings and option boxes,
''' menu load, other stores' orders, test send, pings, logs, the ordering window.
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    ''' <summary>
    ''' PATH as it was before the test, so Dispose can undo the change Recorder makes.
    ''' </summary>
    Private ReadOnly msPath As String = Environment.GetEnvironmentVariable("PATH")
    Private ReadOnly moForms As New List(Of Form)

    ''' <summary>
    ''' xUnit builds a new instance for each test and disposes it afterwards. Disposing restores
    ''' PATH and closes every window that Start opened or that the test added.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PATH", msPath)
        For Each loForm As Form In moForms
            loForm.Close()
        Next
    End Sub

    ''' <summary>The main window, opened as Sub Main opens it.</summary>
    Private Function Start() As fmAPSendHQ
        Dim loForm As New fmAPSendHQ
        moForms.Add(loForm)
        ' Show runs the form's Load, and DoEvents lets queued messages be handled before the test
        ' reads the controls.
        loForm.Show()
        Application.DoEvents()
        Return loForm
    End Function

    ''' <summary>Brings the button's tab to the front, as a user must, and presses it.</summary>
    Private Sub Press(ByVal poForm As fmAPSendHQ, ByVal poButton As Button)
        Dim loCtl As Control = poButton
        ' Walks up the parents to the nearest TabPage, or ends at Nothing when the button is on no
        ' tab.
        Do Until loCtl Is Nothing OrElse TypeOf loCtl Is TabPage
            loCtl = loCtl.Parent
        Loop
        ' Selecting the page first makes the button visible. PerformClick does nothing on a
        ' control that cannot be selected.
        If loCtl IsNot Nothing Then poForm.TabPage.SelectedTab = loCtl
        Application.DoEvents()
        poButton.PerformClick()
    End Sub

    ''' <summary>Double-clicks (psEvent "OnDoubleClick") or clicks a label.</summary>
    Private Sub Raise(ByVal poCtl As Control, ByVal psEvent As String)
        ' OnClick and OnDoubleClick are protected, so reflection invokes them on the control with
        ' EventArgs.Empty, raising the event as a user would.
        GetType(Control).GetMethod(psEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(poCtl, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Puts first on PATH a command psName that waits a second, then appends its arguments to the
    ''' file it returns.
    ''' </summary>
    Private Function Recorder(ByVal psName As String) As String
        Dim lsBin As String = IO.Path.GetFullPath("bin")
        IO.Directory.CreateDirectory(lsBin)
        ' A shell script that sleeps a second and then appends its arguments as one line to
        ' psName.args. A test that reads the file at once sees that line only if the program
        ' waited for the command.
        IO.File.WriteAllText(lsBin & "/" & psName, "#!/bin/sh" & vbLf & "sleep 1; echo ""$*"" >> """ & lsBin & "/" & psName & ".args""" & vbLf)
        ' Without the execute bit the shell cannot run the script from PATH.
        Process.Start("chmod", "+x " & lsBin & "/" & psName).WaitForExit()
        ' The bin folder goes before the saved PATH, so this script is found ahead of any real
        ' command of that name.
        Environment.SetEnvironmentVariable("PATH", lsBin & ":" & msPath)
        Return lsBin & "/" & psName & ".args"
    End Function

    Private Sub Touch(ByVal psDir As String, ByVal ParamArray paNames() As String)
        IO.Directory.CreateDirectory(psDir)
        For Each lsName As String In paNames
            ' Every file gets the same one-character content; the tests look only at names.
            IO.File.WriteAllText(psDir & "/" & lsName, "x")
        Next
    End Sub

    Private Function Column(ByVal poGrid As C1.Win.C1FlexGrid.C1FlexGrid) As String
        Dim lsText As String = ""
        ' Starts at row 1 to skip the fixed header and joins column 0 with spaces; an empty grid
        ' gives "".
        For liRow As Integer = 1 To poGrid.Rows - 1
            lsText = lsText & poGrid(liRow, 0) & " "
        Next
        Return Trim(lsText)
    End Function

    <Fact>
    Public Sub StartUpShowsFilesSettingsAndOptions()
        TestEnv.Reset()
        ' BKSendLL is a lower-case "y", yet LL1.txt is still expected in the list, so the check
        ' ignores case.
        goFC.SetParamValue("ModPO", "Y") : goFC.SetParamValue("BKSendPL", "Y") : goFC.SetParamValue("BKSendLL", "y")
        ' XX1.txt is the only file here left out of the expected list.
        Touch(DatDir, "DD1.txt", "PL1.txt", "LL1.txt", "PO1.txt", "PT1.txt", "ORD1.txt", "PAY1.txt", "INV1.txt", "CHK1.txt", "SO1.txt", "XX1.txt")
        ' Files in the LOG folder beside DAT fill fgDDLog.
        Touch(DatDir & "/../LOG", "DD0.txt")
        SaveSetting("BK3", "BKSendBHQ", "chkNoClear", "Y")
        SaveSetting("BK3", "BKSendBHQ", "chkPingFirst", "Y")
        gvCustApp = "A1"
        Using New Dialogs()
            Dim loForm As fmAPSendHQ = Start()
            Assert.Equal(Format(Now, "yyyy/MM/dd"), loForm.lblDate.Text)
            Assert.Equal("tester", loForm.lblMode.Text)
            Assert.Equal("U.241204", loForm.lblMsg.Text)
            Assert.Equal("DD1.txt PL1.txt LL1.txt PO1.txt PT1.txt ORD1.txt PAY1.txt INV1.txt CHK1.txt SO1.txt", Column(loForm.fgList))
            ' RowData holds each file's full path, while the cell shows only its name.
            Assert.Equal(IO.Path.GetFullPath(DatDir & "/" & "DD1.txt"), loForm.fgList.RowData(1))
            Assert.Equal("DD0.txt", Column(loForm.fgDDLog))
            Assert.Equal("127.0.0.1 store store StoreUp StoreGet " & (2121 + Val(TestEnv.Id)), String.Join(" ", loForm.txtFtpHostIP.Text, loForm.txtFtpUserName.Text, loForm.txtFtpPassword.Text, loForm.txtSendDir.Text, loForm.txtGetDir.Text, loForm.txtFtpPort.Text))
            Assert.True(loForm.chkNoClear.Checked And loForm.chkPingFirst.Checked And loForm.chkPassiveMode.Checked)
            Assert.False(loForm.chkDownloadPDF.Checked Or loForm.chkSendHostIP2.Checked Or loForm.chkNoUpdateMenu.Checked)
            ' chkPassiveMode was never saved before, yet start-up leaves it saved as "Y".
            Assert.Equal("Y", GetSetting("BK3", "BKSendBHQ", "chkPassiveMode"))
            ' Start-up alone leaves the ItemPromo table empty.
            Assert.Equal("0", Scalar("SELECT count(*) FROM ItemPromo"))
            Dim laTabs As New List(Of String)
            ' Cast to TabControl to read the pages actually on the strip, so hidden pages are not
            ' counted.
            For Each loPage As TabPage In CType(loForm.TabPage, TabControl).TabPages
                laTabs.Add(loPage.Text)
            Next
            Assert.Equal("傳送 FTP設定 第2台FTP", String.Join(" ", laTabs))
            Assert.True(loForm.cmdDownLoadPO.Visible)
            ' No dialog may appear during start-up.
            Assert.Empty(Dialogs.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub StartUpListsOptionalFilesOnlyWhenTheirParametersSayY()
        TestEnv.Reset()
        ' With BKSendLL "N", only DD1.txt of these five files is expected in the list.
        goFC.SetParamValue("BKSendLL", "N")
        Touch(DatDir, "DD1.txt", "PL1.txt", "LL1.txt", "PO1.txt", "PT1.txt")
        gvCustApp = "A1"
        SaveSetting("BK3", "BKSendBHQ", "chkPassiveMode", "N")
        Dim loForm As fmAPSendHQ = Start()
        Assert.Equal("DD1.txt", Column(loForm.fgList))
        ' ModPO is not set to Y in this test, and the order download button stays hidden.
        Assert.False(loForm.cmdDownLoadPO.Visible)
        Assert.False(loForm.chkPassiveMode.Checked)
    End Sub

    <Fact>
    Public Sub StartUpFolderIsTheDirSettingElseCBK35DatElseTheProgramFolder()
        TestEnv.Reset()
        DeleteSetting("AP7", "APSendHQ", "txtDir")
        ' With no saved folder, C:\BK35\DAT is shown.
        Assert.Equal("C:\BK35\DAT", Start().txtDir.Text)
        Dim lsDir As String = IO.Path.GetFullPath(DatDir & "/../EXE")
        SaveSetting("AP7", "APSendHQ", "DIR", lsDir)
        Assert.Equal(lsDir, Start().txtDir.Text)
        ' Once the saved folder is deleted, the program folder is shown instead.
        IO.Directory.Delete(lsDir)
        Assert.Equal(Application.StartupPath, Start().txtDir.Text)
    End Sub

    <Fact>
    Public Sub ChosenFolderIsListedAndShownAtNextStart()
        TestEnv.Reset()
        Dim lsRoot As String = IO.Path.GetFullPath("D:/SHOP")
        Touch(lsRoot & "/DAT", "DD7.txt", "CHK7.txt")
        Touch(lsRoot & "/LOG", "DD6.txt")
        Touch(DatDir, "DD1.txt")
        Dim loForm As fmAPSendHQ = Start()
        ' The path is preset before the press, so the dialog answered OK returns it.
        loForm.FolderBrowserDialog1.SelectedPath = lsRoot & "/DAT"
        Using New Dialogs("OK")
            Press(loForm, loForm.cmdSelectFile)
        End Using
        Assert.Equal("DD7.txt CHK7.txt", Column(loForm.fgList))
        ' The LOG folder is found beside the chosen DAT folder.
        Assert.Equal("DD6.txt", Column(loForm.fgDDLog))
        Dim loNext As fmAPSendHQ = Start()
        Assert.Equal(lsRoot & "/DAT", loNext.txtDir.Text)
        Assert.Equal("DD7.txt CHK7.txt", Column(loNext.fgList))

        ' With the LOG folder gone, choosing again blanks lblDDLog and leaves fgDDLog with only
        ' its header row.
        IO.Directory.Delete(lsRoot & "/LOG", True)
        Using New Dialogs("OK")
            Press(loForm, loForm.cmdSelectFile)
        End Using
        Assert.Equal("", loForm.lblDDLog.Text)
        Assert.Equal(1, loForm.fgDDLog.Rows)
    End Sub

    <Fact>
    Public Sub AddedFileJoinsTheSendListWithItsFullPath()
        TestEnv.Reset()
        Touch("D:/", "EXTRA.txt")
        Dim loForm As fmAPSendHQ = Start()
        loForm.OpenFileDialog1.FileName = IO.Path.GetFullPath("D:/EXTRA.txt")
        Using New Dialogs("Open")
            Press(loForm, loForm.cmdAddFile)
        End Using
        ' The added file becomes the last row and shows its full path, while files listed from the
        ' folder show only names.
        Assert.Equal(IO.Path.GetFullPath("D:/EXTRA.txt"), loForm.fgList(loForm.fgList.Rows - 1, 0))
    End Sub

    <Fact>
    Public Sub FtpSettingsAndPortAreSavedAndShownAtNextStart()
        TestEnv.Reset()
        Dim loForm As fmAPSendHQ = Start()
        ' The spaces around the host IP are gone at the next start, so the IP is trimmed when
        ' saved.
        loForm.txtFtpHostIP.Text = " 127.0.0.2 " : loForm.txtFtpUserName.Text = "u1" : loForm.txtFtpPassword.Text = "p1"
        loForm.txtSendDir.Text = "Up1" : loForm.txtGetDir.Text = "Get1" : loForm.txtFtpPort.Text = "2100"
        Press(loForm, loForm.cmdSetFTP)
        Assert.Equal("寫入完成", loForm.lblMsg.Text)
        ' The answers name txtInput and cmdOK, the names frmNumKey gives its box and OK button.
        Using New Dialogs("txtInput=2345", "cmdOK")
            Press(loForm, loForm.cmdFtpPort)
        End Using
        Assert.Equal("2345", loForm.txtFtpPort.Text)
        Dim loNext As fmAPSendHQ = Start()
        Assert.Equal("127.0.0.2 u1 p1 Up1 Get1 2345", String.Join(" ", loNext.txtFtpHostIP.Text, loNext.txtFtpUserName.Text, loNext.txtFtpPassword.Text, loNext.txtSendDir.Text, loNext.txtGetDir.Text, loNext.txtFtpPort.Text))
    End Sub

    <Fact>
    Public Sub PortWithADotIsRefused()
        TestEnv.Reset()
        Dim loForm As fmAPSendHQ = Start()
        ' 21.5 is typed and OK pressed on the keypad, then OK again on the message that refuses
        ' it. Shown(1) is that message.
        Using New Dialogs("txtInput=21.5", "cmdOK", "cmdOK")
            Press(loForm, loForm.cmdFtpPort)
        End Using
        Assert.Contains("連接埠不可有非數字的字元", Dialogs.Shown(1))
        ' A refused port changes neither the box nor the saved setting.
        Assert.Equal(CStr(2121 + Val(TestEnv.Id)), loForm.txtFtpPort.Text)
        Assert.Equal(CStr(2121 + Val(TestEnv.Id)), GetSetting("BKSendBHQ", "FTP", "FtpPort"))
    End Sub

    <Fact>
    Public Sub OptionBoxesSaveYOrNAndShowAtNextStart()
        TestEnv.Reset()
        gvCustApp = "A1"
        Dim loForm As fmAPSendHQ = Start()
        Dim laBoxes() As CheckBox = {loForm.chkNoClear, loForm.chkDownloadPDF, loForm.chkNoUpdateMenu, loForm.chkAutoSilentSend, loForm.chkSendHostIP2, loForm.chkPingFirst}
        For Each loBox As CheckBox In laBoxes
            ' Each box saves "Y" under its own control name as soon as it is checked.
            loBox.Checked = True
            Assert.Equal("Y", GetSetting("BK3", "BKSendBHQ", loBox.Name))
        Next
        loForm.chkPassiveMode.Checked = False
        Assert.Equal("N", GetSetting("BK3", "BKSendBHQ", "chkPassiveMode"))
        Dim loNext As fmAPSendHQ = Start()
        Assert.False(loNext.chkPassiveMode.Checked)
        Assert.True(loNext.chkNoClear.Checked And loNext.chkDownloadPDF.Checked And loNext.chkNoUpdateMenu.Checked And loNext.chkAutoSilentSend.Checked And loNext.chkSendHostIP2.Checked And loNext.chkPingFirst.Checked)
        loNext.chkNoClear.Checked = False
        Assert.Equal("N", GetSetting("BK3", "BKSendBHQ", "chkNoClear"))
    End Sub

    ''' <summary>The main window as 傳送/接收 leaves it with these files downloaded and listed.</summary>
    Private Function WithMenuFiles() As fmAPSendHQ
        ' A header line, then comma-separated rows. MENUITEM.TXT is listed below but never
        ' written.
        IO.File.WriteAllText(DatDir & "/MENUTYPE.TXT", "TypeNo,TypeName" & vbCrLf & "1,Pizza" & vbCrLf & "2,Drink" & vbCrLf)
        IO.File.WriteAllText(DatDir & "/SHIFT.TXT", "ShiftID,ShiftName" & vbCrLf & "A,Early" & vbCrLf)
        IO.File.WriteAllText(DatDir & "/ITEMPROMO.TXT", "ItemName" & vbCrLf & "Cake" & vbCrLf)
        ' Three 'Old' rows give MenuType something to clear; the first message expects 3 rows
        ' cleared.
        goFC.Execute("INSERT INTO MenuType (TypeName) SELECT 'Old' FROM generate_series(1, 3)")
        Dim loForm As fmAPSendHQ = Start()
        For Each lsFile As String In {"MENUTYPE.TXT", "ITEMPROMO.TXT", "MENUITEM.TXT", "SHIFT.TXT"}
            loForm.fgGetList.AddItem(lsFile)
        Next
        ' Made visible by hand so that Press can click it.
        loForm.cmdLoadMenu.Visible = True
        Return loForm
    End Function

    <Fact>
    Public Sub MenuLoadReplacesEachDownloadedTableAndShowsCounts()
        TestEnv.Reset()
        Dim loForm As fmAPSendHQ = WithMenuFiles()
        Dim laMsg As New List(Of String)
        ' Records every text lblMsg takes, in order.
        AddHandler loForm.lblMsg.TextChanged, Sub() laMsg.Add(loForm.lblMsg.Text)
        Using New Dialogs("Yes")
            Press(loForm, loForm.cmdLoadMenu)
        End Using
        Assert.Equal("Pizza Drink", Scalar("SELECT string_agg(TypeName, ' ' ORDER BY TypeNo) FROM MenuType"))
        Assert.Equal("Early", Scalar("SELECT string_agg(ShiftName, ' ') FROM Shift"))
        ' ITEMPROMO.TXT exists but the table stays empty, and the messages mention only MENUTYPE
        ' and SHIFT.
        Assert.Equal("0", Scalar("SELECT count(*) FROM ItemPromo"))
        Assert.Equal("MENUTYPE 清除筆數: 3|MENUTYPE載入2筆資料OK.|SHIFT 清除筆數: 0|SHIFT載入1筆資料OK.", String.Join("|", laMsg))
        ' The Yes/No question is the only dialog shown.
        Assert.Single(Dialogs.Shown)
    End Sub

    <Fact>
    Public Sub MenuLoadAnsweredNoChangesNothing()
        TestEnv.Reset()
        Dim loForm As fmAPSendHQ = WithMenuFiles()
        Using New Dialogs("No")
            Press(loForm, loForm.cmdLoadMenu)
        End Using
        Assert.Equal("3", Scalar("SELECT count(*) FROM MenuType WHERE TypeName = 'Old'"))
        Assert.Equal("0", Scalar("SELECT count(*) FROM Shift"))
        ' Answered No, lblMsg keeps its start-up text.
        Assert.Equal("U.241204", loForm.lblMsg.Text)
    End Sub

    ''' <summary>Head office emptied, this store's ship term S1 and ModPO set.</summary>
    Private Function HQ() As FitsConnection
        TestEnv.Reset()
        goFC.SetParamValue("ModPO", "Y")
        ' Two ShipTerm codes; the orders below use S1 unless told otherwise.
        goFC.ExecuteParams("INSERT INTO xxCode (CodeType, Code, Dscp) VALUES ('ShipTerm', @p0, @p1), ('ShipTerm', @p2, @p3)", 0, "S1", "001 自取", "S2", "002 自取")
        Dim loHQ As New FitsConnection(TestEnv.HQ_DB)
        ' Head office is emptied, so each test sees only the orders it adds.
        loHQ.Execute("DELETE FROM PO_H; DELETE FROM PO_I")
        Return loHQ
    End Function

    ''' <summary>An order with one line; psTerm "S1", type "0", date gOPDate unless given.</summary>
    Private Sub AddPO(ByVal poCnx As FitsConnection, ByVal psOrderNo As String, ByVal psStore As String, ByVal psCust As String, ByVal psUpdDate As String, Optional ByVal psStatus As String = "未出貨", Optional ByVal psTerm As String = "S1", Optional ByVal psType As String = "0", Optional ByVal psDate As String = "2026/12/15")
        poCnx.ExecuteParams("INSERT INTO PO_H (OrderNo, OrderType, StoreID, CustName, ShipDate, ShipTerm, Status, UpdDate) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)", 0, psOrderNo, psType, psStore, psCust, psDate, psTerm, psStatus, psUpdDate)
        poCnx.ExecuteParams("INSERT INTO PO_I (OrderNo, ItemName, Qty) VALUES (@p0, @p1, 1)", 0, psOrderNo, psCust & " item")
    End Sub

    Private Function Orders() As String
        ' One OrderNo:CustName:Status:ItemName entry per order line, sorted by OrderNo; a missing
        ' status or item shows as empty.
        Return Scalar("SELECT string_agg(h.OrderNo || ':' || h.CustName || ':' || coalesce(h.Status, '') || ':' || coalesce(i.ItemName, ''), ' ' ORDER BY h.OrderNo) FROM PO_H h LEFT JOIN PO_I i USING (OrderNo)")
    End Function

    <Fact>
    Public Sub OtherStoresOrdersAreCopiedAndOwnShippedOnesMarked()
        Dim loHQ As FitsConnection = HQ()
        ' A1 is the only order that qualifies. N1, N2 and N3 each differ from it in date, term or
        ' type, and N4 comes from store 001, as D1 does.
        AddPO(loHQ, "A1", "002", "Wang", "2026/12/14 10:00")
        AddPO(loHQ, "N1", "002", "OtherDay", "", psDate:="2026/12/16")
        AddPO(loHQ, "N2", "002", "OtherTerm", "", psTerm:="S2")
        AddPO(loHQ, "N3", "002", "Type1", "", psType:="1")
        AddPO(loHQ, "N4", "001", "Own", "")
        AddPO(loHQ, "D1", "001", "Shipped", "", psStatus:="已出貨")
        ' D1 already exists locally with another status, and head office's shipped status is
        ' expected to be copied onto it.
        AddPO(goFC, "D1", "001", "Shipped", "", psStatus:="已備貨")
        Dim loForm As fmAPSendHQ = Start()
        Using New Dialogs()
            Press(loForm, loForm.cmdDownLoadPO)
        End Using
        Assert.Equal("A1:Wang:未出貨:Wang item D1:Shipped:已出貨:Shipped item", Orders())
        ' The marked order records BKTCPSrv as the user who updated it.
        Assert.Equal("BKTCPSrv", Scalar("SELECT UpdUserID FROM PO_H WHERE OrderNo = 'D1'"))
        ' The one message counts only copied orders, one of them, A1; marking D1 is not counted.
        Assert.Contains("接收訂單張數:1" & vbCrLf & "A1" & vbCrLf, Assert.Single(Dialogs.Shown))
        Assert.True(loForm.cmdDownLoadPO.Visible)
    End Sub

    <Fact>
    Public Sub OrderAlreadyHereIsReplacedWhenUpdatedAtHeadOfficeElseKept()
        Dim loHQ As FitsConnection = HQ()
        AddPO(loHQ, "A1", "002", "New", "2026/12/14 10:00")
        AddPO(loHQ, "B1", "003", "HQ", "")
        AddPO(loHQ, "C1", "002", "Chen", "2026/12/14 11:00")
        ' A1 is newer at head office and is replaced. B1 has no head office update time, so the
        ' local copy is kept. C1 is new, so the count is 2.
        AddPO(goFC, "A1", "002", "Old", "2026/12/01")
        AddPO(goFC, "B1", "003", "Kept", "2026/12/01")
        Dim loForm As fmAPSendHQ = Start()
        Using New Dialogs()
            Press(loForm, loForm.cmdDownLoadPO)
        End Using
        Assert.Equal("A1:New:未出貨:New item B1:Kept:未出貨:Kept item C1:Chen:未出貨:Chen item", Orders())
        Assert.Contains("接收訂單張數:2", Dialogs.Shown(0))
    End Sub

    <Fact>
    Public Sub OrderDownloadNeedsHostIPAndShipTerm()
        HQ()
        ' Without ShipTerm codes the first press is refused; the second press, after the host IP
        ' is blanked, is refused for the IP.
        goFC.Execute("DELETE FROM xxCode")
        Dim loForm As fmAPSendHQ = Start()
        Using New Dialogs()
            Press(loForm, loForm.cmdDownLoadPO)
            ' A host IP of only a space counts as unset.
            SaveSetting("BKSendBHQ", "FTP", "FtpHostIP", " ")
            Press(loForm, loForm.cmdDownLoadPO)
        End Using
        Assert.Contains("未設定ShipTerm代碼(本店訂單交貨方式)!", Dialogs.Shown(0))
        Assert.Contains("未設定總部IP", Dialogs.Shown(1))
        Assert.True(loForm.cmdDownLoadPO.Visible)
    End Sub

    <Fact>
    Public Sub TestSendWritesTheFtpScriptAndRunsItThroughCmd()
        TestEnv.Reset()
        ' cmd is replaced by the recorder, so the test sees its arguments instead of running it.
        Dim lsArgs As String = Recorder("cmd")
        Dim loForm As fmAPSendHQ = Start()
        Press(loForm, loForm.cmdSendStore)
        ' On this system "C:/FTP.TXT" is a relative path, so the script lands under the working
        ' folder.
        Assert.Equal("OPEN 127.0.0.1|store|store|pwd|dir|cd Storedd|pwd|quit|", Replace(IO.File.ReadAllText("C:/FTP.TXT"), vbLf, "|"))
        ' The recorder sleeps a second before writing, so its file is polled up to 50 times.
        For liI As Integer = 1 To 50
            If IO.File.Exists(lsArgs) Then Exit For
            Pause(0.1)
        Next
        ' cmd /k runs ftp with the script, and the same command line deletes the script
        ' afterwards.
        Assert.StartsWith("/k ftp -s:C:", IO.File.ReadAllText(lsArgs))
        Assert.Contains(" & del C:", IO.File.ReadAllText(lsArgs))

        IO.File.Delete("C:/FTP.TXT")
        loForm.txtFtpHostIP.Text = ""
        Press(loForm, loForm.cmdSendStore)
        Assert.Equal("請先設定FTP主機IP", loForm.lblMsg.Text)
        ' With no host IP no script is written.
        Assert.False(IO.File.Exists("C:/FTP.TXT"))
    End Sub

    <Fact>
    Public Sub PingsRunPingAndWaitForIt()
        TestEnv.Reset()
        Dim lsArgs As String = Recorder("Ping")
        Dim loForm As fmAPSendHQ = Start()
        For Each loButton As Button In {loForm.cmdPingTest, loForm.cmdTestHinet, loForm.cmdPingHostIP}
            Press(loForm, loButton)
        Next
        Dim laLines() As String = IO.File.ReadAllLines(lsArgs)
        ' Each of the three buttons ran Ping once with -n 20. Because of the recorder's one-second
        ' sleep, all three lines are there only if each press waited for Ping.
        Assert.Equal(3, laLines.Length)
        Assert.All(laLines, Sub(lsLine) Assert.StartsWith("-n 20 ", lsLine))
        ' The host IP button pings the saved host 127.0.0.1.
        Assert.Equal("-n 20 127.0.0.1", laLines(2))

        loForm.txtFtpHostIP.Text = "127.0.0.1 -c 1"
        Press(loForm, loForm.cmdPingHostIP)
        ' A host IP with extra words is refused: Ping does not run and the file keeps three lines.
        Assert.Equal(3, IO.File.ReadAllLines(lsArgs).Length)
    End Sub

    <Fact>
    Public Sub DoubleClickedDateOpensTheLogAndUserLabelTheMissingErrorFile()
        TestEnv.Reset()
        Dim loForm As fmAPSendHQ = Start()
        Raise(loForm.lblDate, "OnDoubleClick")
        Dim loLog As Form = Nothing
        For Each loOpen As Form In Application.OpenForms
            ' The log window is found by its title, the log file's name.
            If loOpen.Text = gLOGFile Then loLog = loOpen
        Next
        Assert.NotNull(loLog)
        ' Added to the list so Dispose closes it too.
        moForms.Add(loLog)
        Assert.Contains("APSendHQ: U.241204", loLog.Controls(0).Text)
        Raise(loForm.lblMode, "OnDoubleClick")
        ' With no error file, double-clicking the mode label only reports this in lblMsg.
        Assert.Equal("沒找到檔案:" & gERRFile, loForm.lblMsg.Text)
    End Sub

    <Fact>
    Public Sub OrderingWindowOpens()
        TestEnv.Reset()
        Dim loForm As fmAPSendHQ = Start()
        Using New Dialogs("cmdExit")
            Press(loForm, loForm.cmdMatOrder)
        End Using
        ' Pressing cmdMatOrder opens the ordering window, whose text is the first one recorded.
        Assert.Contains("分店訂貨作業", Dialogs.Shown(0))
    End Sub
End Class
