Partial Class fmAPSendHQ
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fmAPSendHQ))
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.lblProgID = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.TabPage = New C1.Win.C1Command.C1DockingTab()
        Me.pag1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.pna01 = New System.Windows.Forms.Panel()
        Me.fgTmpItem = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.fgFile = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.fgTmp = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.cmdAddFile = New System.Windows.Forms.Button()
        Me.cmdDownLoadPO = New System.Windows.Forms.Button()
        Me.cmdMatOrder = New System.Windows.Forms.Button()
        Me.cmdLoadMenu = New System.Windows.Forms.Button()
        Me.cmdExec = New System.Windows.Forms.Button()
        Me.fgGetList = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.lblMain = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdSelectFile = New System.Windows.Forms.Button()
        Me.txtDir = New System.Windows.Forms.TextBox()
        Me.lbl01 = New System.Windows.Forms.Label()
        Me.fgList = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.pag2 = New C1.Win.C1Command.C1DockingTabPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkNoClear = New System.Windows.Forms.CheckBox()
        Me.chkPassiveMode = New System.Windows.Forms.CheckBox()
        Me.chkDownloadPDF = New System.Windows.Forms.CheckBox()
        Me.chkNoUpdateMenu = New System.Windows.Forms.CheckBox()
        Me.chkAutoSilentSend = New System.Windows.Forms.CheckBox()
        Me.chkUpdateEXE = New System.Windows.Forms.CheckBox()
        Me.chkSendHostIP2 = New System.Windows.Forms.CheckBox()
        Me.chkPingFirst = New System.Windows.Forms.CheckBox()
        Me.cmdPingHostIP = New System.Windows.Forms.Button()
        Me.cmdTestHinet = New System.Windows.Forms.Button()
        Me.cmdPingTest = New System.Windows.Forms.Button()
        Me.cmdSendStore = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmdFtpPort = New System.Windows.Forms.Button()
        Me.cmdSetFTP = New System.Windows.Forms.Button()
        Me.txtFtpPort = New System.Windows.Forms.TextBox()
        Me.txtGetDir = New System.Windows.Forms.TextBox()
        Me.lbl06 = New System.Windows.Forms.Label()
        Me.txtSendDir = New System.Windows.Forms.TextBox()
        Me.lbl05 = New System.Windows.Forms.Label()
        Me.txtFtpPassword = New System.Windows.Forms.TextBox()
        Me.lbl04 = New System.Windows.Forms.Label()
        Me.txtFtpUserName = New System.Windows.Forms.TextBox()
        Me.lbl03 = New System.Windows.Forms.Label()
        Me.txtFtpHostIP = New System.Windows.Forms.TextBox()
        Me.lbl02 = New System.Windows.Forms.Label()
        Me.pag3 = New C1.Win.C1Command.C1DockingTabPage()
        Me.chkAutoUpdateCust = New System.Windows.Forms.CheckBox()
        Me.cmdLoadCustUpdate = New System.Windows.Forms.Button()
        Me.cmdUpdateItemPromo = New System.Windows.Forms.Button()
        Me.cmdLoadCustCheckStore = New System.Windows.Forms.Button()
        Me.cmdLoadCust = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmdSetUSBdir = New System.Windows.Forms.Button()
        Me.cmdViewCustFile = New System.Windows.Forms.Button()
        Me.txtCustFile = New System.Windows.Forms.TextBox()
        Me.pag4 = New C1.Win.C1Command.C1DockingTabPage()
        Me.cmdLoadStoreMenu = New System.Windows.Forms.Button()
        Me.cmdProcPCfile = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.lbl07 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.pag5 = New C1.Win.C1Command.C1DockingTabPage()
        Me.cmdFtpPort2 = New System.Windows.Forms.Button()
        Me.txtFtpPort2 = New System.Windows.Forms.TextBox()
        Me.cmdDownLoad = New System.Windows.Forms.Button()
        Me.cmdClearFile = New System.Windows.Forms.Button()
        Me.cmdSendHost2 = New System.Windows.Forms.Button()
        Me.cmdTestHostIP2 = New System.Windows.Forms.Button()
        Me.cmdPingHostIP2 = New System.Windows.Forms.Button()
        Me.cmdSetFTP2 = New System.Windows.Forms.Button()
        Me.fgDDLog = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.lblDDLog = New System.Windows.Forms.Label()
        Me.txtHostIP2 = New System.Windows.Forms.TextBox()
        Me.lbl2ndFTP = New System.Windows.Forms.Label()
        Me.pag7 = New C1.Win.C1Command.C1DockingTabPage()
        Me.cmdImportTK_C = New System.Windows.Forms.Button()
        Me.cmdLoadTK = New System.Windows.Forms.Button()
        Me.cmdImportTKData = New System.Windows.Forms.Button()
        Me.fgTK = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txtTKDateE = New System.Windows.Forms.TextBox()
        Me.txtTKDateB = New System.Windows.Forms.TextBox()
        Me.lbl09 = New System.Windows.Forms.Label()
        Me.lbl08 = New System.Windows.Forms.Label()
        Me.C1SizerLight1 = New C1.Win.C1Sizer.C1SizerLight(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.pnlBottom.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        CType(Me.TabPage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage.SuspendLayout()
        Me.pag1.SuspendLayout()
        Me.pna01.SuspendLayout()
        CType(Me.fgTmpItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fgFile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fgTmp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fgGetList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.fgList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pag2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.pag3.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.pag4.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.pag5.SuspendLayout()
        CType(Me.fgDDLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pag7.SuspendLayout()
        CType(Me.fgTK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        CType(Me.C1SizerLight1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.pnlBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBottom.Controls.Add(Me.lblMsg)
        Me.pnlBottom.Controls.Add(Me.lblMode)
        Me.pnlBottom.Controls.Add(Me.cmdExit)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 529)
        Me.pnlBottom.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(792, 41)
        Me.pnlBottom.TabIndex = 1
        '
        'lblMsg
        '
        Me.lblMsg.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblMsg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMsg.Font = New System.Drawing.Font("新細明體", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.lblMsg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMsg.Location = New System.Drawing.Point(141, 3)
        Me.lblMsg.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(482, 35)
        Me.lblMsg.TabIndex = 12
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMode
        '
        Me.lblMode.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lblMode.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMode.Location = New System.Drawing.Point(9, 9)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(125, 26)
        Me.lblMode.TabIndex = 11
        Me.lblMode.Text = "lblMode"
        Me.lblMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdExit
        '
        Me.cmdExit.Location = New System.Drawing.Point(695, 1)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(93, 35)
        Me.cmdExit.TabIndex = 10
        Me.cmdExit.Text = "結束"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.pnlTop.Controls.Add(Me.lblDate)
        Me.pnlTop.Controls.Add(Me.lblProgID)
        Me.pnlTop.Controls.Add(Me.lblTitle)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(792, 40)
        Me.pnlTop.TabIndex = 2
        '
        'lblDate
        '
        Me.lblDate.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lblDate.Font = New System.Drawing.Font("Times New Roman", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDate.Location = New System.Drawing.Point(643, 6)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(146, 26)
        Me.lblDate.TabIndex = 2
        Me.lblDate.Text = "2014-09-11"
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProgID
        '
        Me.lblProgID.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lblProgID.Font = New System.Drawing.Font("Times New Roman", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgID.Location = New System.Drawing.Point(12, 9)
        Me.lblProgID.Name = "lblProgID"
        Me.lblProgID.Size = New System.Drawing.Size(119, 26)
        Me.lblProgID.TabIndex = 1
        Me.lblProgID.Text = "APSendHQ"
        Me.lblProgID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTitle
        '
        Me.lblTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTitle.Font = New System.Drawing.Font("新細明體", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.lblTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitle.Location = New System.Drawing.Point(250, 2)
        Me.lblTitle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(300, 35)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "分店資料傳送"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pnlMain.Controls.Add(Me.TabPage)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 40)
        Me.pnlMain.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(792, 530)
        Me.pnlMain.TabIndex = 3
        '
        'TabPage
        '
        Me.TabPage.Controls.Add(Me.pag1)
        Me.TabPage.Controls.Add(Me.pag2)
        Me.TabPage.Controls.Add(Me.pag3)
        Me.TabPage.Controls.Add(Me.pag4)
        Me.TabPage.Controls.Add(Me.pag5)
        Me.TabPage.Controls.Add(Me.pag7)
        Me.TabPage.Font = New System.Drawing.Font("Tahoma", 13.25!)
        Me.TabPage.ItemSize = New System.Drawing.Size(120, 36)
        Me.TabPage.Location = New System.Drawing.Point(2, 2)
        Me.TabPage.Name = "TabPage"
        Me.TabPage.Size = New System.Drawing.Size(787, 480)
        Me.TabPage.TabIndex = 3
        Me.TabPage.TabsSpacing = 1
        Me.TabPage.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2007
        Me.TabPage.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2010Black
        '
        'pag1
        '
        Me.pag1.CaptionText = "TabPage1"
        Me.pag1.Controls.Add(Me.pna01)
        Me.pag1.Location = New System.Drawing.Point(1, 39)
        Me.pag1.Name = "pag1"
        Me.pag1.Size = New System.Drawing.Size(785, 440)
        Me.pag1.TabIndex = 0
        Me.pag1.Text = "傳送"
        '
        'pna01
        '
        Me.pna01.BackColor = System.Drawing.SystemColors.Control
        Me.pna01.Controls.Add(Me.fgTmpItem)
        Me.pna01.Controls.Add(Me.fgFile)
        Me.pna01.Controls.Add(Me.fgTmp)
        Me.pna01.Controls.Add(Me.cmdAddFile)
        Me.pna01.Controls.Add(Me.cmdDownLoadPO)
        Me.pna01.Controls.Add(Me.cmdMatOrder)
        Me.pna01.Controls.Add(Me.cmdLoadMenu)
        Me.pna01.Controls.Add(Me.cmdExec)
        Me.pna01.Controls.Add(Me.fgGetList)
        Me.pna01.Controls.Add(Me.lblMain)
        Me.pna01.Controls.Add(Me.GroupBox1)
        Me.pna01.Controls.Add(Me.fgList)
        Me.pna01.Location = New System.Drawing.Point(3, 3)
        Me.pna01.Name = "pna01"
        Me.pna01.Size = New System.Drawing.Size(779, 438)
        Me.pna01.TabIndex = 25
        '
        'fgTmpItem
        '
        Me.fgTmpItem.ColumnInfo = "10,0,0,0,0,140,Columns:"
        Me.fgTmpItem.ExtendLastCol = True
        Me.fgTmpItem.FixedCols = 0
        Me.fgTmpItem.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fgTmpItem.Location = New System.Drawing.Point(568, 273)
        Me.fgTmpItem.Name = "fgTmpItem"
        Me.fgTmpItem.NodeClosedPicture = Nothing
        Me.fgTmpItem.NodeOpenPicture = Nothing
        Me.fgTmpItem.OutlineCol = -1
        Me.fgTmpItem.RowHeightMin = 30
        Me.fgTmpItem.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.fgTmpItem.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fgTmpItem.Size = New System.Drawing.Size(147, 144)
        Me.fgTmpItem.StyleInfo = resources.GetString("fgTmpItem.StyleInfo")
        Me.fgTmpItem.TabIndex = 33
        Me.fgTmpItem.TreeColor = System.Drawing.Color.DarkGray
        Me.fgTmpItem.Visible = False
        Me.fgTmpItem.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'fgFile
        '
        Me.fgFile.ColumnInfo = "10,0,0,0,0,140,Columns:"
        Me.fgFile.ExtendLastCol = True
        Me.fgFile.FixedCols = 0
        Me.fgFile.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fgFile.Location = New System.Drawing.Point(697, 371)
        Me.fgFile.Name = "fgFile"
        Me.fgFile.NodeClosedPicture = Nothing
        Me.fgFile.NodeOpenPicture = Nothing
        Me.fgFile.OutlineCol = -1
        Me.fgFile.RowHeightMin = 30
        Me.fgFile.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.fgFile.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fgFile.Size = New System.Drawing.Size(77, 63)
        Me.fgFile.StyleInfo = resources.GetString("fgFile.StyleInfo")
        Me.fgFile.TabIndex = 32
        Me.fgFile.TreeColor = System.Drawing.Color.DarkGray
        Me.fgFile.Visible = False
        Me.fgFile.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'fgTmp
        '
        Me.fgTmp.ColumnInfo = "10,0,0,0,0,140,Columns:"
        Me.fgTmp.ExtendLastCol = True
        Me.fgTmp.FixedCols = 0
        Me.fgTmp.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fgTmp.Location = New System.Drawing.Point(396, 190)
        Me.fgTmp.Name = "fgTmp"
        Me.fgTmp.NodeClosedPicture = Nothing
        Me.fgTmp.NodeOpenPicture = Nothing
        Me.fgTmp.OutlineCol = -1
        Me.fgTmp.RowHeightMin = 30
        Me.fgTmp.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.fgTmp.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fgTmp.Size = New System.Drawing.Size(132, 244)
        Me.fgTmp.StyleInfo = resources.GetString("fgTmp.StyleInfo")
        Me.fgTmp.TabIndex = 31
        Me.fgTmp.TreeColor = System.Drawing.Color.DarkGray
        Me.fgTmp.Visible = False
        Me.fgTmp.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'cmdAddFile
        '
        Me.cmdAddFile.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdAddFile.Font = New System.Drawing.Font("新細明體", 13.25!)
        Me.cmdAddFile.Location = New System.Drawing.Point(320, 398)
        Me.cmdAddFile.Name = "cmdAddFile"
        Me.cmdAddFile.Size = New System.Drawing.Size(70, 34)
        Me.cmdAddFile.TabIndex = 26
        Me.cmdAddFile.Text = "加檔..."
        Me.cmdAddFile.UseVisualStyleBackColor = False
        '
        'cmdDownLoadPO
        '
        Me.cmdDownLoadPO.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdDownLoadPO.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDownLoadPO.Location = New System.Drawing.Point(697, 215)
        Me.cmdDownLoadPO.Name = "cmdDownLoadPO"
        Me.cmdDownLoadPO.Size = New System.Drawing.Size(74, 52)
        Me.cmdDownLoadPO.TabIndex = 30
        Me.cmdDownLoadPO.Text = "下載他店訂單"
        Me.cmdDownLoadPO.UseVisualStyleBackColor = False
        Me.cmdDownLoadPO.Visible = False
        '
        'cmdMatOrder
        '
        Me.cmdMatOrder.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdMatOrder.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMatOrder.Location = New System.Drawing.Point(556, 96)
        Me.cmdMatOrder.Name = "cmdMatOrder"
        Me.cmdMatOrder.Size = New System.Drawing.Size(104, 52)
        Me.cmdMatOrder.TabIndex = 29
        Me.cmdMatOrder.Text = "分店訂貨"
        Me.cmdMatOrder.UseVisualStyleBackColor = False
        '
        'cmdLoadMenu
        '
        Me.cmdLoadMenu.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdLoadMenu.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLoadMenu.Location = New System.Drawing.Point(697, 154)
        Me.cmdLoadMenu.Name = "cmdLoadMenu"
        Me.cmdLoadMenu.Size = New System.Drawing.Size(74, 52)
        Me.cmdLoadMenu.TabIndex = 28
        Me.cmdLoadMenu.Text = "更新MENU"
        Me.cmdLoadMenu.UseVisualStyleBackColor = False
        Me.cmdLoadMenu.Visible = False
        '
        'cmdExec
        '
        Me.cmdExec.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdExec.Location = New System.Drawing.Point(418, 86)
        Me.cmdExec.Name = "cmdExec"
        Me.cmdExec.Size = New System.Drawing.Size(119, 62)
        Me.cmdExec.TabIndex = 27
        Me.cmdExec.Text = "傳送/接收"
        Me.cmdExec.UseVisualStyleBackColor = False
        '
        'fgGetList
        '
        Me.fgGetList.ColumnInfo = "10,0,0,0,0,140,Columns:"
        Me.fgGetList.ExtendLastCol = True
        Me.fgGetList.FixedCols = 0
        Me.fgGetList.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fgGetList.Location = New System.Drawing.Point(418, 154)
        Me.fgGetList.Name = "fgGetList"
        Me.fgGetList.NodeClosedPicture = Nothing
        Me.fgGetList.NodeOpenPicture = Nothing
        Me.fgGetList.OutlineCol = -1
        Me.fgGetList.RowHeightMin = 30
        Me.fgGetList.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.fgGetList.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fgGetList.Size = New System.Drawing.Size(268, 246)
        Me.fgGetList.StyleInfo = resources.GetString("fgGetList.StyleInfo")
        Me.fgGetList.TabIndex = 26
        Me.fgGetList.TreeColor = System.Drawing.Color.DarkGray
        Me.fgGetList.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'lblMain
        '
        Me.lblMain.ForeColor = System.Drawing.Color.Red
        Me.lblMain.Location = New System.Drawing.Point(414, 11)
        Me.lblMain.Name = "lblMain"
        Me.lblMain.Size = New System.Drawing.Size(338, 75)
        Me.lblMain.TabIndex = 25
        Me.lblMain.Text = "lblMain"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdSelectFile)
        Me.GroupBox1.Controls.Add(Me.txtDir)
        Me.GroupBox1.Controls.Add(Me.lbl01)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(383, 84)
        Me.GroupBox1.TabIndex = 24
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "選取日交易檔資料夾:"
        '
        'cmdSelectFile
        '
        Me.cmdSelectFile.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.cmdSelectFile.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdSelectFile.Location = New System.Drawing.Point(321, 34)
        Me.cmdSelectFile.Name = "cmdSelectFile"
        Me.cmdSelectFile.Size = New System.Drawing.Size(57, 34)
        Me.cmdSelectFile.TabIndex = 25
        Me.cmdSelectFile.Text = "..."
        Me.cmdSelectFile.UseVisualStyleBackColor = False
        '
        'txtDir
        '
        Me.txtDir.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtDir.Location = New System.Drawing.Point(93, 36)
        Me.txtDir.Name = "txtDir"
        Me.txtDir.ReadOnly = True
        Me.txtDir.Size = New System.Drawing.Size(225, 29)
        Me.txtDir.TabIndex = 1
        '
        'lbl01
        '
        Me.lbl01.AutoSize = True
        Me.lbl01.Location = New System.Drawing.Point(6, 37)
        Me.lbl01.Name = "lbl01"
        Me.lbl01.Size = New System.Drawing.Size(88, 22)
        Me.lbl01.TabIndex = 0
        Me.lbl01.Text = "資料目錄:"
        '
        'fgList
        '
        Me.fgList.ColumnInfo = "10,0,0,0,0,140,Columns:"
        Me.fgList.ExtendLastCol = True
        Me.fgList.FixedCols = 0
        Me.fgList.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fgList.Location = New System.Drawing.Point(12, 102)
        Me.fgList.Name = "fgList"
        Me.fgList.NodeClosedPicture = Nothing
        Me.fgList.NodeOpenPicture = Nothing
        Me.fgList.OutlineCol = -1
        Me.fgList.RowHeightMin = 30
        Me.fgList.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.fgList.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fgList.Size = New System.Drawing.Size(381, 292)
        Me.fgList.StyleInfo = resources.GetString("fgList.StyleInfo")
        Me.fgList.TabIndex = 21
        Me.fgList.TreeColor = System.Drawing.Color.DarkGray
        Me.fgList.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'pag2
        '
        Me.pag2.Controls.Add(Me.Panel1)
        Me.pag2.Location = New System.Drawing.Point(1, 39)
        Me.pag2.Name = "pag2"
        Me.pag2.Size = New System.Drawing.Size(785, 440)
        Me.pag2.TabIndex = 1
        Me.pag2.Text = "FTP設定"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.chkNoClear)
        Me.Panel1.Controls.Add(Me.chkPassiveMode)
        Me.Panel1.Controls.Add(Me.chkDownloadPDF)
        Me.Panel1.Controls.Add(Me.chkNoUpdateMenu)
        Me.Panel1.Controls.Add(Me.chkAutoSilentSend)
        Me.Panel1.Controls.Add(Me.chkUpdateEXE)
        Me.Panel1.Controls.Add(Me.chkSendHostIP2)
        Me.Panel1.Controls.Add(Me.chkPingFirst)
        Me.Panel1.Controls.Add(Me.cmdPingHostIP)
        Me.Panel1.Controls.Add(Me.cmdTestHinet)
        Me.Panel1.Controls.Add(Me.cmdPingTest)
        Me.Panel1.Controls.Add(Me.cmdSendStore)
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Location = New System.Drawing.Point(4, 6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(781, 431)
        Me.Panel1.TabIndex = 1
        '
        'chkNoClear
        '
        Me.chkNoClear.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.chkNoClear.Location = New System.Drawing.Point(553, 378)
        Me.chkNoClear.Name = "chkNoClear"
        Me.chkNoClear.Size = New System.Drawing.Size(156, 37)
        Me.chkNoClear.TabIndex = 40
        Me.chkNoClear.Text = "傳送完成不清檔"
        Me.chkNoClear.UseVisualStyleBackColor = True
        '
        'chkPassiveMode
        '
        Me.chkPassiveMode.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.chkPassiveMode.Location = New System.Drawing.Point(553, 336)
        Me.chkPassiveMode.Name = "chkPassiveMode"
        Me.chkPassiveMode.Size = New System.Drawing.Size(136, 36)
        Me.chkPassiveMode.TabIndex = 39
        Me.chkPassiveMode.Text = "Passive模式"
        Me.chkPassiveMode.UseVisualStyleBackColor = True
        '
        'chkDownloadPDF
        '
        Me.chkDownloadPDF.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.chkDownloadPDF.Location = New System.Drawing.Point(553, 290)
        Me.chkDownloadPDF.Name = "chkDownloadPDF"
        Me.chkDownloadPDF.Size = New System.Drawing.Size(125, 38)
        Me.chkDownloadPDF.TabIndex = 38
        Me.chkDownloadPDF.Text = "下載PDF檔"
        Me.chkDownloadPDF.UseVisualStyleBackColor = True
        Me.chkDownloadPDF.Visible = False
        '
        'chkNoUpdateMenu
        '
        Me.chkNoUpdateMenu.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.chkNoUpdateMenu.Location = New System.Drawing.Point(553, 231)
        Me.chkNoUpdateMenu.Name = "chkNoUpdateMenu"
        Me.chkNoUpdateMenu.Size = New System.Drawing.Size(145, 49)
        Me.chkNoUpdateMenu.TabIndex = 37
        Me.chkNoUpdateMenu.Text = "不更新總公司下載資料"
        Me.chkNoUpdateMenu.UseVisualStyleBackColor = True
        '
        'chkAutoSilentSend
        '
        Me.chkAutoSilentSend.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.chkAutoSilentSend.Location = New System.Drawing.Point(553, 170)
        Me.chkAutoSilentSend.Name = "chkAutoSilentSend"
        Me.chkAutoSilentSend.Size = New System.Drawing.Size(156, 54)
        Me.chkAutoSilentSend.TabIndex = 36
        Me.chkAutoSilentSend.Text = "日結時自動傳送(Background)"
        Me.chkAutoSilentSend.UseVisualStyleBackColor = True
        '
        'chkUpdateEXE
        '
        Me.chkUpdateEXE.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.chkUpdateEXE.Location = New System.Drawing.Point(553, 126)
        Me.chkUpdateEXE.Name = "chkUpdateEXE"
        Me.chkUpdateEXE.Size = New System.Drawing.Size(136, 47)
        Me.chkUpdateEXE.TabIndex = 35
        Me.chkUpdateEXE.Text = "下載更新程式"
        Me.chkUpdateEXE.UseVisualStyleBackColor = True
        '
        'chkSendHostIP2
        '
        Me.chkSendHostIP2.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.chkSendHostIP2.Location = New System.Drawing.Point(553, 71)
        Me.chkSendHostIP2.Name = "chkSendHostIP2"
        Me.chkSendHostIP2.Size = New System.Drawing.Size(145, 54)
        Me.chkSendHostIP2.TabIndex = 34
        Me.chkSendHostIP2.Text = "同時傳送第2台FTP主機"
        Me.chkSendHostIP2.UseVisualStyleBackColor = True
        '
        'chkPingFirst
        '
        Me.chkPingFirst.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.chkPingFirst.Location = New System.Drawing.Point(553, 15)
        Me.chkPingFirst.Name = "chkPingFirst"
        Me.chkPingFirst.Size = New System.Drawing.Size(136, 58)
        Me.chkPingFirst.TabIndex = 33
        Me.chkPingFirst.Text = "先測試FTP主機連線狀態"
        Me.chkPingFirst.UseVisualStyleBackColor = True
        '
        'cmdPingHostIP
        '
        Me.cmdPingHostIP.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdPingHostIP.Location = New System.Drawing.Point(400, 358)
        Me.cmdPingHostIP.Name = "cmdPingHostIP"
        Me.cmdPingHostIP.Size = New System.Drawing.Size(107, 56)
        Me.cmdPingHostIP.TabIndex = 32
        Me.cmdPingHostIP.Text = "Ping測試"
        Me.cmdPingHostIP.UseVisualStyleBackColor = False
        '
        'cmdTestHinet
        '
        Me.cmdTestHinet.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdTestHinet.Location = New System.Drawing.Point(291, 358)
        Me.cmdTestHinet.Name = "cmdTestHinet"
        Me.cmdTestHinet.Size = New System.Drawing.Size(107, 56)
        Me.cmdTestHinet.TabIndex = 31
        Me.cmdTestHinet.Text = "測試HinetDNS"
        Me.cmdTestHinet.UseVisualStyleBackColor = False
        '
        'cmdPingTest
        '
        Me.cmdPingTest.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdPingTest.Location = New System.Drawing.Point(183, 358)
        Me.cmdPingTest.Name = "cmdPingTest"
        Me.cmdPingTest.Size = New System.Drawing.Size(107, 56)
        Me.cmdPingTest.TabIndex = 30
        Me.cmdPingTest.Text = "測試寬頻分享器"
        Me.cmdPingTest.UseVisualStyleBackColor = False
        '
        'cmdSendStore
        '
        Me.cmdSendStore.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdSendStore.Location = New System.Drawing.Point(75, 358)
        Me.cmdSendStore.Name = "cmdSendStore"
        Me.cmdSendStore.Size = New System.Drawing.Size(107, 56)
        Me.cmdSendStore.TabIndex = 29
        Me.cmdSendStore.Text = "測試傳送"
        Me.cmdSendStore.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GroupBox2.Controls.Add(Me.cmdFtpPort)
        Me.GroupBox2.Controls.Add(Me.cmdSetFTP)
        Me.GroupBox2.Controls.Add(Me.txtFtpPort)
        Me.GroupBox2.Controls.Add(Me.txtGetDir)
        Me.GroupBox2.Controls.Add(Me.lbl06)
        Me.GroupBox2.Controls.Add(Me.txtSendDir)
        Me.GroupBox2.Controls.Add(Me.lbl05)
        Me.GroupBox2.Controls.Add(Me.txtFtpPassword)
        Me.GroupBox2.Controls.Add(Me.lbl04)
        Me.GroupBox2.Controls.Add(Me.txtFtpUserName)
        Me.GroupBox2.Controls.Add(Me.lbl03)
        Me.GroupBox2.Controls.Add(Me.txtFtpHostIP)
        Me.GroupBox2.Controls.Add(Me.lbl02)
        Me.GroupBox2.Location = New System.Drawing.Point(75, 24)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(432, 316)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "參數設定"
        '
        'cmdFtpPort
        '
        Me.cmdFtpPort.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.cmdFtpPort.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.cmdFtpPort.Location = New System.Drawing.Point(25, 247)
        Me.cmdFtpPort.Name = "cmdFtpPort"
        Me.cmdFtpPort.Size = New System.Drawing.Size(85, 50)
        Me.cmdFtpPort.TabIndex = 30
        Me.cmdFtpPort.Text = "特殊通訊埠"
        Me.cmdFtpPort.UseVisualStyleBackColor = False
        '
        'cmdSetFTP
        '
        Me.cmdSetFTP.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdSetFTP.Location = New System.Drawing.Point(325, 176)
        Me.cmdSetFTP.Name = "cmdSetFTP"
        Me.cmdSetFTP.Size = New System.Drawing.Size(89, 52)
        Me.cmdSetFTP.TabIndex = 29
        Me.cmdSetFTP.Text = "設定"
        Me.cmdSetFTP.UseVisualStyleBackColor = False
        '
        'txtFtpPort
        '
        Me.txtFtpPort.Location = New System.Drawing.Point(116, 268)
        Me.txtFtpPort.Name = "txtFtpPort"
        Me.txtFtpPort.Size = New System.Drawing.Size(85, 29)
        Me.txtFtpPort.TabIndex = 10
        Me.txtFtpPort.Text = "/usr/Data"
        '
        'txtGetDir
        '
        Me.txtGetDir.Location = New System.Drawing.Point(158, 199)
        Me.txtGetDir.Name = "txtGetDir"
        Me.txtGetDir.Size = New System.Drawing.Size(140, 29)
        Me.txtGetDir.TabIndex = 9
        Me.txtGetDir.Text = "/usr/Data"
        '
        'lbl06
        '
        Me.lbl06.Location = New System.Drawing.Point(53, 200)
        Me.lbl06.Name = "lbl06"
        Me.lbl06.Size = New System.Drawing.Size(101, 22)
        Me.lbl06.TabIndex = 8
        Me.lbl06.Text = "下載目錄"
        Me.lbl06.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSendDir
        '
        Me.txtSendDir.Location = New System.Drawing.Point(158, 158)
        Me.txtSendDir.Name = "txtSendDir"
        Me.txtSendDir.Size = New System.Drawing.Size(140, 29)
        Me.txtSendDir.TabIndex = 7
        Me.txtSendDir.Text = "/usr/Data"
        '
        'lbl05
        '
        Me.lbl05.Location = New System.Drawing.Point(53, 161)
        Me.lbl05.Name = "lbl05"
        Me.lbl05.Size = New System.Drawing.Size(101, 22)
        Me.lbl05.TabIndex = 6
        Me.lbl05.Text = "上傳目錄"
        Me.lbl05.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtFtpPassword
        '
        Me.txtFtpPassword.Location = New System.Drawing.Point(158, 118)
        Me.txtFtpPassword.Name = "txtFtpPassword"
        Me.txtFtpPassword.Size = New System.Drawing.Size(140, 29)
        Me.txtFtpPassword.TabIndex = 5
        Me.txtFtpPassword.Text = "1111"
        '
        'lbl04
        '
        Me.lbl04.Location = New System.Drawing.Point(53, 120)
        Me.lbl04.Name = "lbl04"
        Me.lbl04.Size = New System.Drawing.Size(101, 22)
        Me.lbl04.TabIndex = 4
        Me.lbl04.Text = "登入密碼"
        Me.lbl04.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtFtpUserName
        '
        Me.txtFtpUserName.Location = New System.Drawing.Point(158, 77)
        Me.txtFtpUserName.Name = "txtFtpUserName"
        Me.txtFtpUserName.Size = New System.Drawing.Size(140, 29)
        Me.txtFtpUserName.TabIndex = 3
        Me.txtFtpUserName.Text = "ftpuser"
        '
        'lbl03
        '
        Me.lbl03.Location = New System.Drawing.Point(53, 79)
        Me.lbl03.Name = "lbl03"
        Me.lbl03.Size = New System.Drawing.Size(101, 22)
        Me.lbl03.TabIndex = 2
        Me.lbl03.Text = "登入帳號"
        Me.lbl03.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtFtpHostIP
        '
        Me.txtFtpHostIP.Location = New System.Drawing.Point(158, 36)
        Me.txtFtpHostIP.Name = "txtFtpHostIP"
        Me.txtFtpHostIP.Size = New System.Drawing.Size(140, 29)
        Me.txtFtpHostIP.TabIndex = 1
        Me.txtFtpHostIP.Text = "192.168.0.100"
        '
        'lbl02
        '
        Me.lbl02.Location = New System.Drawing.Point(53, 32)
        Me.lbl02.Name = "lbl02"
        Me.lbl02.Size = New System.Drawing.Size(101, 33)
        Me.lbl02.TabIndex = 0
        Me.lbl02.Text = "連線IP位址"
        Me.lbl02.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pag3
        '
        Me.pag3.Controls.Add(Me.chkAutoUpdateCust)
        Me.pag3.Controls.Add(Me.cmdLoadCustUpdate)
        Me.pag3.Controls.Add(Me.cmdUpdateItemPromo)
        Me.pag3.Controls.Add(Me.cmdLoadCustCheckStore)
        Me.pag3.Controls.Add(Me.cmdLoadCust)
        Me.pag3.Controls.Add(Me.GroupBox3)
        Me.pag3.Location = New System.Drawing.Point(1, 39)
        Me.pag3.Name = "pag3"
        Me.pag3.Size = New System.Drawing.Size(785, 440)
        Me.pag3.TabIndex = 2
        Me.pag3.Text = "客戶主檔"
        '
        'chkAutoUpdateCust
        '
        Me.chkAutoUpdateCust.BackColor = System.Drawing.SystemColors.Control
        Me.chkAutoUpdateCust.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.chkAutoUpdateCust.Location = New System.Drawing.Point(563, 179)
        Me.chkAutoUpdateCust.Name = "chkAutoUpdateCust"
        Me.chkAutoUpdateCust.Size = New System.Drawing.Size(135, 50)
        Me.chkAutoUpdateCust.TabIndex = 32
        Me.chkAutoUpdateCust.Text = "下載後自動更新(完整更新)"
        Me.chkAutoUpdateCust.UseVisualStyleBackColor = False
        '
        'cmdLoadCustUpdate
        '
        Me.cmdLoadCustUpdate.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdLoadCustUpdate.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.cmdLoadCustUpdate.Location = New System.Drawing.Point(559, 253)
        Me.cmdLoadCustUpdate.Name = "cmdLoadCustUpdate"
        Me.cmdLoadCustUpdate.Size = New System.Drawing.Size(138, 60)
        Me.cmdLoadCustUpdate.TabIndex = 31
        Me.cmdLoadCustUpdate.Text = "只更新新增的會員資料"
        Me.cmdLoadCustUpdate.UseVisualStyleBackColor = False
        '
        'cmdUpdateItemPromo
        '
        Me.cmdUpdateItemPromo.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdUpdateItemPromo.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.cmdUpdateItemPromo.Location = New System.Drawing.Point(376, 336)
        Me.cmdUpdateItemPromo.Name = "cmdUpdateItemPromo"
        Me.cmdUpdateItemPromo.Size = New System.Drawing.Size(138, 60)
        Me.cmdUpdateItemPromo.TabIndex = 30
        Me.cmdUpdateItemPromo.Text = "更新會員促銷檔"
        Me.cmdUpdateItemPromo.UseVisualStyleBackColor = False
        '
        'cmdLoadCustCheckStore
        '
        Me.cmdLoadCustCheckStore.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdLoadCustCheckStore.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.cmdLoadCustCheckStore.Location = New System.Drawing.Point(376, 258)
        Me.cmdLoadCustCheckStore.Name = "cmdLoadCustCheckStore"
        Me.cmdLoadCustCheckStore.Size = New System.Drawing.Size(138, 60)
        Me.cmdLoadCustCheckStore.TabIndex = 29
        Me.cmdLoadCustCheckStore.Text = "只更新非本店建檔的會員資料"
        Me.cmdLoadCustCheckStore.UseVisualStyleBackColor = False
        '
        'cmdLoadCust
        '
        Me.cmdLoadCust.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdLoadCust.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.cmdLoadCust.Location = New System.Drawing.Point(376, 179)
        Me.cmdLoadCust.Name = "cmdLoadCust"
        Me.cmdLoadCust.Size = New System.Drawing.Size(174, 60)
        Me.cmdLoadCust.TabIndex = 28
        Me.cmdLoadCust.Text = "開始更新(完整更新)"
        Me.cmdLoadCust.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GroupBox3.Controls.Add(Me.cmdSetUSBdir)
        Me.GroupBox3.Controls.Add(Me.cmdViewCustFile)
        Me.GroupBox3.Controls.Add(Me.txtCustFile)
        Me.GroupBox3.Location = New System.Drawing.Point(62, 64)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(536, 69)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "客戶主檔"
        '
        'cmdSetUSBdir
        '
        Me.cmdSetUSBdir.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.cmdSetUSBdir.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdSetUSBdir.Location = New System.Drawing.Point(407, 25)
        Me.cmdSetUSBdir.Name = "cmdSetUSBdir"
        Me.cmdSetUSBdir.Size = New System.Drawing.Size(45, 32)
        Me.cmdSetUSBdir.TabIndex = 26
        Me.cmdSetUSBdir.Text = "..."
        Me.cmdSetUSBdir.UseVisualStyleBackColor = False
        '
        'cmdViewCustFile
        '
        Me.cmdViewCustFile.Location = New System.Drawing.Point(468, 24)
        Me.cmdViewCustFile.Name = "cmdViewCustFile"
        Me.cmdViewCustFile.Size = New System.Drawing.Size(60, 34)
        Me.cmdViewCustFile.TabIndex = 2
        Me.cmdViewCustFile.Text = "瀏覽"
        Me.cmdViewCustFile.UseVisualStyleBackColor = True
        '
        'txtCustFile
        '
        Me.txtCustFile.Location = New System.Drawing.Point(59, 28)
        Me.txtCustFile.Name = "txtCustFile"
        Me.txtCustFile.Size = New System.Drawing.Size(335, 29)
        Me.txtCustFile.TabIndex = 0
        '
        'pag4
        '
        Me.pag4.Controls.Add(Me.cmdLoadStoreMenu)
        Me.pag4.Controls.Add(Me.cmdProcPCfile)
        Me.pag4.Controls.Add(Me.GroupBox4)
        Me.pag4.Location = New System.Drawing.Point(1, 39)
        Me.pag4.Name = "pag4"
        Me.pag4.Size = New System.Drawing.Size(785, 440)
        Me.pag4.TabIndex = 3
        Me.pag4.Text = "後台轉檔\移動碟"
        '
        'cmdLoadStoreMenu
        '
        Me.cmdLoadStoreMenu.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdLoadStoreMenu.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.cmdLoadStoreMenu.Location = New System.Drawing.Point(247, 246)
        Me.cmdLoadStoreMenu.Name = "cmdLoadStoreMenu"
        Me.cmdLoadStoreMenu.Size = New System.Drawing.Size(138, 60)
        Me.cmdLoadStoreMenu.TabIndex = 31
        Me.cmdLoadStoreMenu.Text = "載入總部更新檔"
        Me.cmdLoadStoreMenu.UseVisualStyleBackColor = False
        '
        'cmdProcPCfile
        '
        Me.cmdProcPCfile.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdProcPCfile.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.cmdProcPCfile.Location = New System.Drawing.Point(67, 246)
        Me.cmdProcPCfile.Name = "cmdProcPCfile"
        Me.cmdProcPCfile.Size = New System.Drawing.Size(138, 60)
        Me.cmdProcPCfile.TabIndex = 30
        Me.cmdProcPCfile.Text = "載入總部變價檔(PC檔)"
        Me.cmdProcPCfile.UseVisualStyleBackColor = False
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GroupBox4.Controls.Add(Me.lbl07)
        Me.GroupBox4.Controls.Add(Me.Button2)
        Me.GroupBox4.Controls.Add(Me.Button3)
        Me.GroupBox4.Controls.Add(Me.TextBox1)
        Me.GroupBox4.Location = New System.Drawing.Point(67, 54)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(574, 93)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "選取後台轉檔(或移動碟)資料夾:"
        '
        'lbl07
        '
        Me.lbl07.Location = New System.Drawing.Point(18, 34)
        Me.lbl07.Name = "lbl07"
        Me.lbl07.Size = New System.Drawing.Size(168, 38)
        Me.lbl07.TabIndex = 27
        Me.lbl07.Text = "交易資料轉出目錄:"
        Me.lbl07.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.Button2.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.Button2.Location = New System.Drawing.Point(380, 38)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(45, 32)
        Me.Button2.TabIndex = 26
        Me.Button2.Text = "..."
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(459, 28)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(100, 44)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "瀏覽"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(191, 40)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(183, 29)
        Me.TextBox1.TabIndex = 0
        '
        'pag5
        '
        Me.pag5.Controls.Add(Me.cmdFtpPort2)
        Me.pag5.Controls.Add(Me.txtFtpPort2)
        Me.pag5.Controls.Add(Me.cmdDownLoad)
        Me.pag5.Controls.Add(Me.cmdClearFile)
        Me.pag5.Controls.Add(Me.cmdSendHost2)
        Me.pag5.Controls.Add(Me.cmdTestHostIP2)
        Me.pag5.Controls.Add(Me.cmdPingHostIP2)
        Me.pag5.Controls.Add(Me.cmdSetFTP2)
        Me.pag5.Controls.Add(Me.fgDDLog)
        Me.pag5.Controls.Add(Me.lblDDLog)
        Me.pag5.Controls.Add(Me.txtHostIP2)
        Me.pag5.Controls.Add(Me.lbl2ndFTP)
        Me.pag5.Location = New System.Drawing.Point(1, 39)
        Me.pag5.Name = "pag5"
        Me.pag5.Size = New System.Drawing.Size(785, 440)
        Me.pag5.TabIndex = 4
        Me.pag5.Text = "第2台FTP"
        '
        'cmdFtpPort2
        '
        Me.cmdFtpPort2.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.cmdFtpPort2.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.cmdFtpPort2.Location = New System.Drawing.Point(460, 332)
        Me.cmdFtpPort2.Name = "cmdFtpPort2"
        Me.cmdFtpPort2.Size = New System.Drawing.Size(85, 50)
        Me.cmdFtpPort2.TabIndex = 39
        Me.cmdFtpPort2.Text = "特殊通訊埠"
        Me.cmdFtpPort2.UseVisualStyleBackColor = False
        '
        'txtFtpPort2
        '
        Me.txtFtpPort2.Location = New System.Drawing.Point(551, 353)
        Me.txtFtpPort2.Name = "txtFtpPort2"
        Me.txtFtpPort2.Size = New System.Drawing.Size(85, 29)
        Me.txtFtpPort2.TabIndex = 38
        '
        'cmdDownLoad
        '
        Me.cmdDownLoad.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdDownLoad.Font = New System.Drawing.Font("Tahoma", 13.25!)
        Me.cmdDownLoad.Location = New System.Drawing.Point(665, 72)
        Me.cmdDownLoad.Name = "cmdDownLoad"
        Me.cmdDownLoad.Size = New System.Drawing.Size(112, 51)
        Me.cmdDownLoad.TabIndex = 37
        Me.cmdDownLoad.Text = "程式下載"
        Me.cmdDownLoad.UseVisualStyleBackColor = False
        Me.cmdDownLoad.Visible = False
        '
        'cmdClearFile
        '
        Me.cmdClearFile.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdClearFile.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.cmdClearFile.Location = New System.Drawing.Point(665, 254)
        Me.cmdClearFile.Name = "cmdClearFile"
        Me.cmdClearFile.Size = New System.Drawing.Size(112, 42)
        Me.cmdClearFile.TabIndex = 36
        Me.cmdClearFile.Text = "選取資料夾"
        Me.cmdClearFile.UseVisualStyleBackColor = False
        Me.cmdClearFile.Visible = False
        '
        'cmdSendHost2
        '
        Me.cmdSendHost2.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdSendHost2.Font = New System.Drawing.Font("Tahoma", 13.25!)
        Me.cmdSendHost2.Location = New System.Drawing.Point(460, 129)
        Me.cmdSendHost2.Name = "cmdSendHost2"
        Me.cmdSendHost2.Size = New System.Drawing.Size(112, 51)
        Me.cmdSendHost2.TabIndex = 35
        Me.cmdSendHost2.Text = "傳送DD檔"
        Me.cmdSendHost2.UseVisualStyleBackColor = False
        '
        'cmdTestHostIP2
        '
        Me.cmdTestHostIP2.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdTestHostIP2.Font = New System.Drawing.Font("Tahoma", 13.25!)
        Me.cmdTestHostIP2.Location = New System.Drawing.Point(665, 186)
        Me.cmdTestHostIP2.Name = "cmdTestHostIP2"
        Me.cmdTestHostIP2.Size = New System.Drawing.Size(112, 51)
        Me.cmdTestHostIP2.TabIndex = 34
        Me.cmdTestHostIP2.Text = "測試傳送"
        Me.cmdTestHostIP2.UseVisualStyleBackColor = False
        Me.cmdTestHostIP2.Visible = False
        '
        'cmdPingHostIP2
        '
        Me.cmdPingHostIP2.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdPingHostIP2.Font = New System.Drawing.Font("Tahoma", 13.25!)
        Me.cmdPingHostIP2.Location = New System.Drawing.Point(665, 129)
        Me.cmdPingHostIP2.Name = "cmdPingHostIP2"
        Me.cmdPingHostIP2.Size = New System.Drawing.Size(112, 51)
        Me.cmdPingHostIP2.TabIndex = 33
        Me.cmdPingHostIP2.Text = "Ping測試"
        Me.cmdPingHostIP2.UseVisualStyleBackColor = False
        Me.cmdPingHostIP2.Visible = False
        '
        'cmdSetFTP2
        '
        Me.cmdSetFTP2.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdSetFTP2.Font = New System.Drawing.Font("Tahoma", 13.25!)
        Me.cmdSetFTP2.Location = New System.Drawing.Point(460, 30)
        Me.cmdSetFTP2.Name = "cmdSetFTP2"
        Me.cmdSetFTP2.Size = New System.Drawing.Size(112, 51)
        Me.cmdSetFTP2.TabIndex = 32
        Me.cmdSetFTP2.Text = "設定"
        Me.cmdSetFTP2.UseVisualStyleBackColor = False
        '
        'fgDDLog
        '
        Me.fgDDLog.ColumnInfo = "10,0,0,0,0,140,Columns:"
        Me.fgDDLog.ExtendLastCol = True
        Me.fgDDLog.FixedCols = 0
        Me.fgDDLog.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fgDDLog.Location = New System.Drawing.Point(58, 104)
        Me.fgDDLog.Name = "fgDDLog"
        Me.fgDDLog.NodeClosedPicture = Nothing
        Me.fgDDLog.NodeOpenPicture = Nothing
        Me.fgDDLog.OutlineCol = -1
        Me.fgDDLog.RowHeightMin = 30
        Me.fgDDLog.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.fgDDLog.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fgDDLog.Size = New System.Drawing.Size(381, 320)
        Me.fgDDLog.StyleInfo = resources.GetString("fgDDLog.StyleInfo")
        Me.fgDDLog.TabIndex = 22
        Me.fgDDLog.TreeColor = System.Drawing.Color.DarkGray
        Me.fgDDLog.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'lblDDLog
        '
        Me.lblDDLog.BackColor = System.Drawing.SystemColors.Control
        Me.lblDDLog.Location = New System.Drawing.Point(57, 72)
        Me.lblDDLog.Name = "lblDDLog"
        Me.lblDDLog.Size = New System.Drawing.Size(227, 26)
        Me.lblDDLog.TabIndex = 4
        Me.lblDDLog.Text = "lblDDLog"
        '
        'txtHostIP2
        '
        Me.txtHostIP2.BackColor = System.Drawing.Color.PaleTurquoise
        Me.txtHostIP2.Location = New System.Drawing.Point(263, 35)
        Me.txtHostIP2.Name = "txtHostIP2"
        Me.txtHostIP2.Size = New System.Drawing.Size(140, 29)
        Me.txtHostIP2.TabIndex = 3
        Me.txtHostIP2.Text = "203.0.113.37"
        '
        'lbl2ndFTP
        '
        Me.lbl2ndFTP.BackColor = System.Drawing.SystemColors.Control
        Me.lbl2ndFTP.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lbl2ndFTP.Location = New System.Drawing.Point(101, 31)
        Me.lbl2ndFTP.Name = "lbl2ndFTP"
        Me.lbl2ndFTP.Size = New System.Drawing.Size(156, 33)
        Me.lbl2ndFTP.TabIndex = 2
        Me.lbl2ndFTP.Text = "第2台主機IP位址"
        Me.lbl2ndFTP.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pag7
        '
        Me.pag7.Controls.Add(Me.cmdImportTK_C)
        Me.pag7.Controls.Add(Me.cmdLoadTK)
        Me.pag7.Controls.Add(Me.cmdImportTKData)
        Me.pag7.Controls.Add(Me.fgTK)
        Me.pag7.Controls.Add(Me.GroupBox5)
        Me.pag7.Location = New System.Drawing.Point(1, 39)
        Me.pag7.Name = "pag7"
        Me.pag7.Size = New System.Drawing.Size(785, 440)
        Me.pag7.TabIndex = 6
        Me.pag7.Text = "票券傳送"
        '
        'cmdImportTK_C
        '
        Me.cmdImportTK_C.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdImportTK_C.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.cmdImportTK_C.Location = New System.Drawing.Point(496, 329)
        Me.cmdImportTK_C.Name = "cmdImportTK_C"
        Me.cmdImportTK_C.Size = New System.Drawing.Size(141, 55)
        Me.cmdImportTK_C.TabIndex = 33
        Me.cmdImportTK_C.Text = "轉入票券發行檔"
        Me.cmdImportTK_C.UseVisualStyleBackColor = False
        '
        'cmdLoadTK
        '
        Me.cmdLoadTK.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdLoadTK.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.cmdLoadTK.Location = New System.Drawing.Point(496, 257)
        Me.cmdLoadTK.Name = "cmdLoadTK"
        Me.cmdLoadTK.Size = New System.Drawing.Size(141, 55)
        Me.cmdLoadTK.TabIndex = 32
        Me.cmdLoadTK.Text = "票卷異動檔轉入"
        Me.cmdLoadTK.UseVisualStyleBackColor = False
        '
        'cmdImportTKData
        '
        Me.cmdImportTKData.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.cmdImportTKData.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.cmdImportTKData.Location = New System.Drawing.Point(563, 111)
        Me.cmdImportTKData.Name = "cmdImportTKData"
        Me.cmdImportTKData.Size = New System.Drawing.Size(138, 60)
        Me.cmdImportTKData.TabIndex = 31
        Me.cmdImportTKData.Text = "同步票券資料"
        Me.cmdImportTKData.UseVisualStyleBackColor = False
        '
        'fgTK
        '
        Me.fgTK.ColumnInfo = "10,0,0,0,0,140,Columns:"
        Me.fgTK.ExtendLastCol = True
        Me.fgTK.FixedCols = 0
        Me.fgTK.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fgTK.Location = New System.Drawing.Point(36, 111)
        Me.fgTK.Name = "fgTK"
        Me.fgTK.NodeClosedPicture = Nothing
        Me.fgTK.NodeOpenPicture = Nothing
        Me.fgTK.OutlineCol = -1
        Me.fgTK.RowHeightMin = 30
        Me.fgTK.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.fgTK.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fgTK.Size = New System.Drawing.Size(438, 308)
        Me.fgTK.StyleInfo = resources.GetString("fgTK.StyleInfo")
        Me.fgTK.TabIndex = 24
        Me.fgTK.TreeColor = System.Drawing.Color.DarkGray
        Me.fgTK.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GroupBox5.Controls.Add(Me.txtTKDateE)
        Me.GroupBox5.Controls.Add(Me.txtTKDateB)
        Me.GroupBox5.Controls.Add(Me.lbl09)
        Me.GroupBox5.Controls.Add(Me.lbl08)
        Me.GroupBox5.Location = New System.Drawing.Point(36, 27)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(459, 78)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        '
        'txtTKDateE
        '
        Me.txtTKDateE.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtTKDateE.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.txtTKDateE.Location = New System.Drawing.Point(297, 31)
        Me.txtTKDateE.Name = "txtTKDateE"
        Me.txtTKDateE.Size = New System.Drawing.Size(114, 27)
        Me.txtTKDateE.TabIndex = 58
        Me.txtTKDateE.Text = "105/6/25"
        Me.txtTKDateE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtTKDateB
        '
        Me.txtTKDateB.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtTKDateB.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.txtTKDateB.Location = New System.Drawing.Point(150, 31)
        Me.txtTKDateB.Name = "txtTKDateB"
        Me.txtTKDateB.Size = New System.Drawing.Size(114, 27)
        Me.txtTKDateB.TabIndex = 57
        Me.txtTKDateB.Text = "105/6/25"
        Me.txtTKDateB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl09
        '
        Me.lbl09.Font = New System.Drawing.Font("新細明體", 12.5!)
        Me.lbl09.Location = New System.Drawing.Point(265, 34)
        Me.lbl09.Name = "lbl09"
        Me.lbl09.Size = New System.Drawing.Size(35, 19)
        Me.lbl09.TabIndex = 56
        Me.lbl09.Text = "-至-"
        '
        'lbl08
        '
        Me.lbl08.Font = New System.Drawing.Font("新細明體", 12.5!)
        Me.lbl08.Location = New System.Drawing.Point(24, 36)
        Me.lbl08.Name = "lbl08"
        Me.lbl08.Size = New System.Drawing.Size(124, 19)
        Me.lbl08.TabIndex = 55
        Me.lbl08.Text = "指定下載日期:"
        '
        'C1SizerLight1
        '
        Me.C1SizerLight1.Enabled = False
        Me.C1SizerLight1.ResizeFonts = False
        '
        'FontDialog1
        '
        Me.FontDialog1.Color = System.Drawing.SystemColors.ControlText
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'fmAPSendHQ
        '
        Me.C1SizerLight1.SetAutoResize(Me, False)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(792, 570)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlTop)
        Me.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimizeBox = False
        Me.Name = "fmAPSendHQ"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "fmMain"
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        CType(Me.TabPage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage.ResumeLayout(False)
        Me.pag1.ResumeLayout(False)
        Me.pna01.ResumeLayout(False)
        CType(Me.fgTmpItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fgFile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fgTmp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fgGetList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.fgList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pag2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.pag3.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.pag4.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.pag5.ResumeLayout(False)
        Me.pag5.PerformLayout()
        CType(Me.fgDDLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pag7.ResumeLayout(False)
        CType(Me.fgTK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.C1SizerLight1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pag1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents pna01 As System.Windows.Forms.Panel
    Friend WithEvents fgTmpItem As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents cmdAddFile As System.Windows.Forms.Button
    Friend WithEvents cmdMatOrder As System.Windows.Forms.Button
    Friend WithEvents cmdLoadMenu As System.Windows.Forms.Button
    Friend WithEvents cmdExec As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSelectFile As System.Windows.Forms.Button
    Friend WithEvents lbl01 As System.Windows.Forms.Label
    Friend WithEvents pag2 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chkUpdateEXE As System.Windows.Forms.CheckBox
    Friend WithEvents cmdPingHostIP As System.Windows.Forms.Button
    Friend WithEvents cmdTestHinet As System.Windows.Forms.Button
    Friend WithEvents cmdPingTest As System.Windows.Forms.Button
    Friend WithEvents cmdSendStore As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdFtpPort As System.Windows.Forms.Button
    Friend WithEvents cmdSetFTP As System.Windows.Forms.Button
    Friend WithEvents lbl02 As System.Windows.Forms.Label
    Friend WithEvents lbl03 As System.Windows.Forms.Label
    Friend WithEvents lbl04 As System.Windows.Forms.Label
    Friend WithEvents lbl05 As System.Windows.Forms.Label
    Friend WithEvents lbl06 As System.Windows.Forms.Label
    Friend WithEvents lbl07 As System.Windows.Forms.Label
    Friend WithEvents pag3 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents cmdLoadCustUpdate As System.Windows.Forms.Button
    Friend WithEvents cmdUpdateItemPromo As System.Windows.Forms.Button
    Friend WithEvents cmdLoadCustCheckStore As System.Windows.Forms.Button
    Friend WithEvents cmdLoadCust As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSetUSBdir As System.Windows.Forms.Button
    Friend WithEvents cmdViewCustFile As System.Windows.Forms.Button
    Friend WithEvents txtCustFile As System.Windows.Forms.TextBox
    Friend WithEvents pag4 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents cmdLoadStoreMenu As System.Windows.Forms.Button
    Friend WithEvents cmdProcPCfile As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents pag5 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents cmdDownLoad As System.Windows.Forms.Button
    Friend WithEvents lbl2ndFTP As System.Windows.Forms.Label
    Friend WithEvents pag7 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
End Class
