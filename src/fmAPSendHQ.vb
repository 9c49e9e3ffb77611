' Sets up a C1 FlexGrid form that works with data files in a working folder and that folder's LOG
' folder. The constructor runs initForm once, after InitializeComponent. initForm reads the
' working directory and the checkbox states from the VB registry settings, fills the file grids,
' and hides some tabs. Timer1 and the lblProgID click handler only change label text and tooltips.
' Every procedure uses On Error GoTo with Resume Next. After ErrorProc reports a failure, the code
' carries on at the next statement, so one failed step does not stop the steps after it.
Imports C1.Win.C1FlexGrid.Classic

Partial Public Class fmAPSendHQ
    Inherits System.Windows.Forms.Form

    Friend WithEvents C1SizerLight1 As C1.Win.C1Sizer.C1SizerLight
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents lblProgID As System.Windows.Forms.Label
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents TabPage As C1.Win.C1Command.C1DockingTab
    Friend WithEvents fgList As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents cmdDownLoadPO As System.Windows.Forms.Button
    Friend WithEvents fgGetList As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents lblMain As System.Windows.Forms.Label
    Friend WithEvents txtDir As System.Windows.Forms.TextBox
    Friend WithEvents fgFile As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents chkNoClear As System.Windows.Forms.CheckBox
    Friend WithEvents chkPassiveMode As System.Windows.Forms.CheckBox
    Friend WithEvents chkDownloadPDF As System.Windows.Forms.CheckBox
    Friend WithEvents chkNoUpdateMenu As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoSilentSend As System.Windows.Forms.CheckBox
    Friend WithEvents chkSendHostIP2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkPingFirst As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoUpdateCust As System.Windows.Forms.CheckBox
    Friend WithEvents lblDDLog As System.Windows.Forms.Label
    Friend WithEvents cmdClearFile As System.Windows.Forms.Button
    Friend WithEvents cmdSendHost2 As System.Windows.Forms.Button
    Friend WithEvents cmdTestHostIP2 As System.Windows.Forms.Button
    Friend WithEvents cmdPingHostIP2 As System.Windows.Forms.Button
    Friend WithEvents cmdSetFTP2 As System.Windows.Forms.Button
    Friend WithEvents fgDDLog As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents cmdImportTK_C As System.Windows.Forms.Button
    Friend WithEvents cmdLoadTK As System.Windows.Forms.Button
    Friend WithEvents cmdImportTKData As System.Windows.Forms.Button
    Friend WithEvents fgTK As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents txtTKDateE As System.Windows.Forms.TextBox
    Friend WithEvents txtTKDateB As System.Windows.Forms.TextBox
    Friend WithEvents lbl09 As System.Windows.Forms.Label
    Friend WithEvents lbl08 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents cmdFtpPort2 As System.Windows.Forms.Button
    Friend WithEvents txtFtpPort2 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Shown in lblMsg and written to the log when the form starts.
    ''' </summary>
    Private msVER_ID As String = "U.241204"
    ''' <summary>
    ''' Holds the ModPO parameter. Only the exact value "Y" makes cmdDownLoadPO visible.
    ''' </summary>
    Private msModPO As String = ""

    Public Sub New()
        InitializeComponent()
        ' initForm must run after InitializeComponent, because it uses the controls that
        ' InitializeComponent creates.
        initForm()
    End Sub

    Private Sub initForm()
        On Error GoTo ErrorHandler
        ' The sizer stays off while controls are resized and filled, and it is turned on again at
        ' the end. Because of Resume Next, this still happens if a step in between fails.
        C1SizerLight1.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        DoEvents()

        Dim lsMsg, lsAPPATH As String
        '------------------------
        Dim toolTip1 As New ToolTip() 'tooltip
        ' This first tooltip shows App.UpdateDate. Clicking lblProgID later sets the tooltip to
        ' the assembly's creation time.
        Call toolTip1.SetToolTip(lblProgID, App.UpdateDate)
        ' -----------------------
        Me.Text = ""

        initCaption(Me, False)   '讀入畫面, 初始欄[Caption]
        lblDate.Text = Format(Date.Now, gCalendar)
        ' lblMode shows the user id until Timer1 ticks, and then it shows the clock.
        lblMode.Text = gUserID
        lblMsg.Text = msVER_ID
        WriteLog(lblProgID.Text & ": " & msVER_ID)
        Timer1.Interval = 1000
        Timer1.Enabled = False

        ' If GetParamValue returns False, msModPO is reset to "", so a failed lookup keeps the
        ' download button hidden.
        If Not goFC.GetParamValue("ModPO", msModPO) Then
            msModPO = ""
        End If

        Call CheckTable_ItemPromo()

        ' The directory is chosen in this order: the registry DIR value, then C:\BK35\DAT, then
        ' App.Path if the chosen folder does not exist. For example, if DIR is blank and
        ' C:\BK35\DAT is missing, App.Path is used.
        lsAPPATH = GetSetting("AP7", "APSendHQ", "DIR", "")
        If lsAPPATH = "" Then
            lsAPPATH = "C:\BK35\DAT"
        End If
        If Not DirExists(lsAPPATH) Then
            lsAPPATH = App.Path
        End If

        With fgList
            .Cols = 2
            Call FGSetHeader(fgList, _T("  資料檔名|作業狀態", ""))
            .ColWidth(0) = 150
            .ColWidth(1) = 80
            .ExtendLastCol = True
            .ColAlignment(1) = AlignmentSettings.flexAlignCenterCenter
        End With

        ' TKDATA
        With fgTK
            .Cols = 2
            .Rows = 1
            Call FGSetHeader(fgTK, _T("  資料檔名|作業狀態", ""))
            .ColWidth(0) = 150
            .ColWidth(1) = 80
            .ExtendLastCol = True
            .ColAlignment(1) = AlignmentSettings.flexAlignCenterCenter
        End With


        With fgDDLog
            .Cols = 2
            .Rows = 1
            Call FGSetHeader(fgDDLog, _T("  資料檔名|作業狀態", ""))
            .ColWidth(0) = 150
            .ColWidth(1) = 80
            .ExtendLastCol = True
            .ColAlignment(0) = AlignmentSettings.flexAlignCenterCenter
            .ColAlignment(1) = AlignmentSettings.flexAlignCenterCenter
        End With

        With fgList
            .SelectionMode = SelModeSettings.flexSelectionListBox
            .Row = 1
        End With

        With fgGetList
            .Cols = 1
            .Rows = 1
            .Item(0, 0) = _T("  下 載 檔 案 ", "")
            .ExtendLastCol = True
        End With

        txtDir.Text = lsAPPATH

        ' A saved txtDir value that is not blank replaces the directory chosen above. Its
        ' existence is not checked here, so it wins even when DIR pointed to a valid folder.
        Dim lsSavedDir As String = GetSetting("AP7", "APSendHQ", "txtDir", "")
        If Trim(lsSavedDir) <> "" Then txtDir.Text = lsSavedDir
        Call ListDirDDfiles(txtDir.Text, fgList)


        Dim lsLogDir As String

        ' The log grid lists the LOG folder under whatever GetPath returns for the chosen
        ' directory. lblDDLog shows that path.
        lsLogDir = GetPath(txtDir.Text) & "\LOG"
        lblDDLog.Text = lsLogDir
        fgDDLog.Rows = 1
        Call ListDirDDfiles(lsLogDir, fgDDLog)

        Call getFTPsetting()

        lsMsg = _T("請注意!", "") & vbCrLf
        lsMsg = lsMsg & _T("本作業應該要在POS主機上執行", "") & vbCrLf & _T("若[無法登入FTP], 請檢查IE是否為連線狀態.", "")
        lblMain.Text = lsMsg
        ' The checkbox states are stored under the "BK3"/"BKSendBHQ" section, while the directory
        ' uses "AP7"/"APSendHQ". Code that saves these values must use the matching pair. A box is
        ' checked only when its stored value is exactly "Y".
        If GetSetting("BK3", "BKSendBHQ", "chkNoClear", "") = "Y" Then
            chkNoClear.Checked = True
        Else
            chkNoClear.Checked = False
        End If

        ' For customer app "A1", passive mode is seeded to "Y" only if no value exists yet, and
        ' this happens before the value is read below. So the first run shows the box checked,
        ' while any stored value that is not empty, such as "N", is left alone.
        If gvCustApp = "A1" Then
            If GetSetting("BK3", "BKSendBHQ", "chkPassiveMode", "") = "" Then
                Call SaveSetting("BK3", "BKSendBHQ", "chkPassiveMode", "Y")
            End If
        End If

        DoEvents()

        If GetSetting("BK3", "BKSendBHQ", "chkAutoUpdateCust", "") = "Y" Then
            chkAutoUpdateCust.Checked = True
        Else
            chkAutoUpdateCust.Checked = False
        End If

        If GetSetting("BK3", "BKSendBHQ", "chkPassiveMode", "") = "Y" Then
            chkPassiveMode.Checked = True
        Else
            chkPassiveMode.Checked = False
        End If

        If GetSetting("BK3", "BKSendBHQ", "chkDownloadPDF", "") = "Y" Then
            chkDownloadPDF.Checked = True
        Else
            chkDownloadPDF.Checked = False
        End If

        If GetSetting("BK3", "BKSendBHQ", "chkAutoSilentSend", "") = "Y" Then
            chkAutoSilentSend.Checked = True
        Else
            chkAutoSilentSend.Checked = False
        End If

        If GetSetting("BK3", "BKSendBHQ", "chkNoUpdateMenu", "") = "Y" Then
            chkNoUpdateMenu.Checked = True
        Else
            chkNoUpdateMenu.Checked = False
        End If

        If GetSetting("BK3", "BKSendBHQ", "chkSendHostIP2", "") = "Y" Then
            chkSendHostIP2.Checked = True
        Else
            chkSendHostIP2.Checked = False
        End If

        If GetSetting("BK3", "BKSendBHQ", "chkPingFirst", "") = "Y" Then
            chkPingFirst.Checked = True
        Else
            chkPingFirst.Checked = False
        End If


        With fgFile
            .Cols = 2
            .Rows = 1
            Call FGSetHeader(fgFile, _T("  資料檔名|作業狀態", ""))
            .ColWidth(0) = 150
            .ColWidth(1) = 80
            .ExtendLastCol = True
            .ColAlignment(0) = AlignmentSettings.flexAlignCenterCenter
            .ColAlignment(1) = AlignmentSettings.flexAlignCenterCenter
            .SelectionMode = SelModeSettings.flexSelectionListBox
            .Editable = EditableSettings.flexEDNone
        End With

        ' Nothing here hides the button when the value is not "Y", so in that case its designer
        ' visibility applies.
        If msModPO = "Y" Then
            cmdDownLoadPO.Visible = True
        End If

        ' Hides the tabs at indexes 2, 3 and 5 of the docking tab collection. The remaining tabs
        ' stay visible.
        TabPage.TabPages(2).TabVisible = False
        TabPage.TabPages(3).TabVisible = False
        TabPage.TabPages(5).TabVisible = False

        ' The cursor is reset after the error-handling path too, because Resume Next leads back to
        ' these lines.
        Me.Cursor = Cursors.Default
        DoEvents()
        C1SizerLight1.Enabled = True
        Exit Sub
ErrorHandler:
        ErrorProc("initForm")
        Resume Next
    End Sub

#Region "Directory list"
    ''' <summary>
    ''' Fills pGrid with the names of files in psDir that match psPattern. psException, when it is
    ''' not blank, is a substring, and any name containing it is skipped regardless of case. For
    ''' example, psException "BAK" skips "DD01.bak".
    ''' </summary>
    Private Sub ListFileInDir(ByVal psDir As String, ByVal psPattern As String, _
                            ByRef pGrid As C1.Win.C1FlexGrid.C1FlexGrid, Optional ByVal psException As String = "")
        Dim loDir As System.IO.DirectoryInfo
        Dim loFile As System.IO.FileInfo
        Dim loGrid As FitsGrid

        On Error GoTo ErrorHandler
        If pGrid Is Nothing Then Exit Sub
        loGrid = New FitsGrid(pGrid)

        ' The grid is cut back to its fixed header rows before the folder is checked, so a missing
        ' folder leaves the grid empty instead of keeping the old names.
        loGrid.Rows = loGrid.FixedRows

        If DirExists(psDir) = False Then Exit Sub

        loDir = New System.IO.DirectoryInfo(psDir)
        ' GetFiles reads only the top level of the folder, not its subfolders.
        For Each loFile In loDir.GetFiles(psPattern)
            If psException <> "" Then
                If InStr(loFile.Name, psException, CompareMethod.Text) > 0 Then Continue For
            End If
            loGrid.AddRow(loFile.Name)
        Next loFile
        loGrid.AutoSize(0, -1)

ExitProc:
        Exit Sub
ErrorHandler:
        Call ErrorProc("ListFileInDir")
        Resume Next
    End Sub
#End Region

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        End
    End Sub

    Private Sub fmAPSendHQ_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' initForm leaves Timer1 disabled, so ticks happen only after it is enabled. Each tick
    ''' replaces the user id in lblMode with the time at 1000 ms intervals.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        lblMode.Text = Format(Now, "HH:mm:ss")
    End Sub

    Private Sub cmdViewLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error GoTo ErrorHandler
        Dim lsPath As String = Application.StartupPath
ErrorExit:
        Exit Sub
ErrorHandler:
        ErrorProc("cmdViewLog_Click")
        Resume Next
    End Sub

    Private Sub lblProgID_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblProgID.Click
        Dim lsStartupPath, lsAssemblyFile As String
        Dim loInfo As System.IO.FileInfo
        Dim lsDateTime As String

        On Error GoTo ErrorHandler
        lsStartupPath = System.Windows.Forms.Application.StartupPath
        lsAssemblyFile = System.Reflection.Assembly.GetExecutingAssembly.Location
        ' Builds the path from the startup folder and the running assembly's file name, then reads
        ' that file's creation time. The time is turned into a string by implicit conversion.
        loInfo = My.Computer.FileSystem.GetFileInfo(lsStartupPath & "\" & System.IO.Path.GetFileName(lsAssemblyFile))
        lsDateTime = loInfo.CreationTime
        ' A new ToolTip is created on every click to show the creation time in place of the text
        ' set during initialisation.
        Dim toolTip1 As New ToolTip() 'tooltip
        Call toolTip1.SetToolTip(lblProgID, lsDateTime)
ExitProc:
        Exit Sub
ErrorHandler:
        Call ErrorProc("lblProgID_Click")
        Resume Next
    End Sub
End Class
