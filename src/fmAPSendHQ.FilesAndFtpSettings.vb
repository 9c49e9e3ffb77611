Imports System.IO
Imports adodb
Partial Public Class fmAPSendHQ
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtFtpPort As System.Windows.Forms.TextBox
    Friend WithEvents txtGetDir As System.Windows.Forms.TextBox
    Friend WithEvents txtSendDir As System.Windows.Forms.TextBox
    Friend WithEvents txtFtpPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtFtpUserName As System.Windows.Forms.TextBox
    Friend WithEvents txtFtpHostIP As System.Windows.Forms.TextBox
    Friend WithEvents txtHostIP2 As System.Windows.Forms.TextBox

    Function LoadStoreMenu(ByVal pvFileName As String) As Boolean
        On Error GoTo ErrorHandler
        Dim aryString, vFieldList As Object, cRecord As Object, vFileDate As Object
        Dim vExecStatus As Object, j, st, n As Object
        Dim vFieldValue As Object, vTableCsv As Object
        Dim reader As StreamReader
        Dim lok, i

        LoadStoreMenu = False
        If Not FileExists(pvFileName) Then Exit Function

        vExecStatus = False
        reader = New StreamReader(pvFileName, System.Text.Encoding.Default)
        ' The whole file loads, or nothing of it: a failure undoes every table it emptied.
        goFC.BeginTrans()
        n = 0
        Do While Not reader.EndOfStream

            cRecord = reader.ReadLine() : n = n + 1

            If LeftFS(cRecord, 8) = "FILEDATE" Then

                vFileDate = Mid(cRecord, 10)
            Else
                If LeftFS(cRecord, 8) = "TABLECSV" Then

                    vTableCsv = Mid(cRecord, 10)

                    If 1 = 1 Then '論是New table or Existing, Truncate to Zero
                        'SET TO ZERO
                        j = 0 : lok = False
                        vSQL = "Delete from " & QuotName(vTableCsv) : goFC.Execute(vSQL, 0)

                        '123,PizzaCategory1
                        cRecord = reader.ReadLine() : n = n + 1
                        If Len(cRecord) < 1 Then Exit Do

                        '依FieldList 組 csv
                        aryString = Split(cRecord, ",")
                        For i = 0 To UBound(aryString)
                            If i = 0 Then 'Field名稱
                                vFieldList = QuotName(aryString(0))
                            Else '累加
                                vFieldList = vFieldList & "," & QuotName(aryString(i))
                            End If
                        Next

                        '下一道 起INSERT
                        cRecord = reader.ReadLine() : n = n + 1
                    End If

                End If

                '起INSERT
                aryString = Split(cRecord, ",")
                For i = 0 To UBound(aryString)
                    If Len(aryString(i)) < 1 Then aryString(i) = "NULL"
                    If LeftFS(aryString(i), 1) = "#" Then aryString(i) = Replace(aryString(i), "#", "'")
                    aryString(i) = SQLValue(aryString(i))
                    If i = 0 Then 'Field名稱
                        vFieldValue = "@p" & i
                    Else '累加
                        vFieldValue = vFieldValue & ",@p" & i
                    End If
                Next

                j = j + 1

                vSQL = "INSERT INTO " & QuotName(vTableCsv)
                vSQL = vSQL & " ( " & vFieldList & " ) " 'PizzaCategoryID 自動
                vSQL = vSQL & " Values ( " & vFieldValue & " ) "
                goFC.ExecuteParams(vSQL, 0, CType(aryString, String()))
            End If
        Loop
        goFC.CommitTrans()
        WriteAPLog(App.EXEName, "StoreMenu", _T("載入分店共用資料檔OK", ""), Nothing)
        vExecStatus = True
        LoadStoreMenu = True
ExitHere:
        On Error Resume Next
        goFC.RollbackTrans()
        reader.Close()
        Return LoadStoreMenu
ErrorHandler:
        ErrorProc("fmAPSendHQ_LoadStoreMenu")
        Resume ExitHere
    End Function


    Private Sub cmdAddFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddFile.Click
        On Error GoTo ErrorHandler
        Dim vAns As String, vMsg As String, vItem

        With OpenFileDialog1
            .Filter = _T("txt檔案(*.txt)|*.txt|All Files (*.*)|*.*", "")
            Select Case .ShowDialog
                Case Windows.Forms.DialogResult.OK

                    vItem = ""
                    vItem = vItem & OpenFileDialog1.FileName & vbTab
                    vItem = vItem & ""

                    fgList.AddItem(vItem)
            End Select
        End With

ExitHere:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("fmAPSendBHQ_cmdAddFile_Click")
        Resume ExitHere
    End Sub

    Private Sub cmdSelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectFile.Click
        On Error GoTo ErrorHandler
        Dim vAns As String, vMsg As String, vDir

        If FolderBrowserDialog1.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            txtDir.Text = FolderBrowserDialog1.SelectedPath
            If txtDir.Text = "" Then GoTo ExitHere
            ListDirDDfiles(txtDir.Text, fgList)
            vDir = GetPath(txtDir.Text) & "\LOG"
            If Not DirExists(vDir) Then
                lblDDLog.Text = ""
                fgDDLog.Rows = 1
            Else
                lblDDLog.Text = vDir
                ListDirDDfiles(vDir, fgDDLog)
            End If
            SaveSetting("AP7", "APSendHQ", "txtDir", txtDir.Text)
        End If

ExitHere:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("cmdSelectFile_Click")
        Resume ExitHere
    End Sub

    Private Sub ListDirDDfiles(ByVal pvDir As String, ByVal pFG As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)
        On Error GoTo ErrorHandler
        Dim di As System.IO.DirectoryInfo
        Dim diar1() As IO.FileInfo, dra As IO.FileInfo
        Dim diar2() As IO.FileInfo, dra2 As IO.FileInfo
        Dim diar3() As IO.FileInfo, dra3 As IO.FileInfo
        Dim diar4() As IO.FileInfo, dra4 As IO.FileInfo
        Dim diar5() As IO.FileInfo, dra5 As IO.FileInfo
        Dim diar6() As IO.FileInfo, dra6 As IO.FileInfo
        Dim diar7() As IO.FileInfo, dra7 As IO.FileInfo
        Dim diar8() As IO.FileInfo, dra8 As IO.FileInfo
        Dim diar9() As IO.FileInfo, dra9 As IO.FileInfo
        Dim diar10() As IO.FileInfo, dra10 As IO.FileInfo
        Dim diar11() As IO.FileInfo, dra11 As IO.FileInfo
        Dim vItem, vMsg As String
        Dim vBKSendPL As String, vBKSendLL As String

        pFG.Rows = 1
        If Not DirExists(pvDir) Then Exit Sub

        vMsg = ""
        di = New System.IO.DirectoryInfo(pvDir)
        diar1 = di.GetFiles("DD*.txt")

        For Each dra In diar1
            vItem = ""
            vItem = vItem & dra.Name & vbTab
            vItem = vItem & ""
            pFG.AddItem(vItem)
            pFG.RowData(pFG.Rows - 1) = dra.FullName '放 fullpath
        Next dra

        If Not GetParamValue("BKSendPL", vBKSendPL, Nothing) Then vBKSendPL = "N" Else vBKSendPL = UCase(vBKSendPL)
        If vBKSendPL = "Y" Then
            '2013.03.25 PL檔
            diar2 = di.GetFiles("PL*.txt")
            For Each dra2 In diar2
                vItem = ""
                vItem = vItem & dra2.Name & vbTab
                vItem = vItem & ""
                pFG.AddItem(vItem)
                pFG.RowData(pFG.Rows - 1) = dra2.FullName '放 fullpath
            Next dra2
        End If

        If Not GetParamValue("BKSendLL", vBKSendLL, Nothing) Then vBKSendLL = "N" Else vBKSendLL = UCase(vBKSendLL)
        If vBKSendLL = "Y" Then
            '2013.03.25 LL檔
            diar3 = di.GetFiles("LL*.txt")
            For Each dra3 In diar3
                vItem = ""
                vItem = vItem & dra3.Name & vbTab
                vItem = vItem & ""
                pFG.AddItem(vItem)
                pFG.RowData(pFG.Rows - 1) = dra3.FullName '放 fullpath
            Next dra3
        End If

        If msModPO = "Y" Then
            '2013.04.05 PO檔
            diar4 = di.GetFiles("PO*.txt")
            For Each dra4 In diar4
                vItem = ""
                vItem = vItem & dra4.Name & vbTab
                vItem = vItem & ""
                pFG.AddItem(vItem)
                pFG.RowData(pFG.Rows - 1) = dra4.FullName '放 fullpath
            Next dra4

            '2013.04.05 PT檔
            diar5 = di.GetFiles("PT*.txt")
            For Each dra5 In diar5
                vItem = ""
                vItem = vItem & dra5.Name & vbTab
                vItem = vItem & ""
                pFG.AddItem(vItem)
                pFG.RowData(pFG.Rows - 1) = dra5.FullName '放 fullpath
            Next dra5
        End If

        '2013.03.21 ORD檔
        diar6 = di.GetFiles("ORD*.txt")
        For Each dra6 In diar6
            vItem = ""
            vItem = vItem & dra6.Name & vbTab
            vItem = vItem & ""
            pFG.AddItem(vItem)
            pFG.RowData(pFG.Rows - 1) = dra6.FullName '放 fullpath
        Next dra6

        '2013.03.15 PAY檔 
        diar7 = di.GetFiles("PAY*.txt")
        For Each dra7 In diar7
            vItem = ""
            vItem = vItem & dra7.Name & vbTab
            vItem = vItem & ""
            pFG.AddItem(vItem)
            pFG.RowData(pFG.Rows - 1) = dra7.FullName '放 fullpath
        Next dra7

        '2013.03.25 INV檔
        diar8 = di.GetFiles("INV*.txt")
        For Each dra8 In diar8
            vItem = ""
            vItem = vItem & dra8.Name & vbTab
            vItem = vItem & ""
            pFG.AddItem(vItem)
            pFG.RowData(pFG.Rows - 1) = dra8.FullName '放 fullpath
        Next dra8

        '2013.03.06 CHK檔
        diar9 = di.GetFiles("CHK*.txt")
        For Each dra9 In diar9
            vItem = ""
            vItem = vItem & dra9.Name & vbTab
            vItem = vItem & ""
            pFG.AddItem(vItem)
            pFG.RowData(pFG.Rows - 1) = dra9.FullName '放 fullpath
        Next dra9

        '2013.04.17 SO 檔
        diar11 = di.GetFiles("SO*.txt")
        For Each dra11 In diar11
            vItem = ""
            vItem = vItem & dra11.Name & vbTab
            vItem = vItem & ""
            pFG.AddItem(vItem)
            pFG.RowData(pFG.Rows - 1) = dra11.FullName '放 fullpath
        Next dra11

ExitHere:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("fmBKsendBHQ_ListDirDDfiles")
        Resume ExitHere
    End Sub

    Private Sub cmdSetFTP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetFTP.Click
        On Error GoTo ErrorHandler
        Dim vAns As String, vMsg As String

        SaveSetting("BKSendBHQ", "FTP", "FtpHostIP", Trim(txtFtpHostIP.Text))
        SaveSetting("BKSendBHQ", "FTP", "FtpUserName", Trim(txtFtpUserName.Text))
        SaveSetting("BKSendBHQ", "FTP", "FtpPassword", Trim(txtFtpPassword.Text))
        SaveSetting("BKSendBHQ", "FTP", "SendDir", Trim(txtSendDir.Text))
        SaveSetting("BKSendBHQ", "FTP", "GetDir", Trim(txtGetDir.Text))
        SaveSetting("BKSendBHQ", "FTP", "FtpPort", Trim(txtFtpPort.Text))
        vAns = _T("寫入完成", "") : DisplblMsg(lblMsg, vAns, 0)

        getFTPsetting()

ExitHere:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("fmAPsendBHQ_cmdSetFTP_Click")
        Resume ExitHere
    End Sub

    Private Sub getFTPsetting()
        On Error GoTo ErrorHandler
        Dim vItem As Object

        txtFtpHostIP.Text = GetSetting("BKSendBHQ", "FTP", "FtpHostIP", "")
        txtFtpUserName.Text = GetSetting("BKSendBHQ", "FTP", "FtpUserName", "")
        txtFtpPassword.Text = GetSetting("BKSendBHQ", "FTP", "FtpPassword", "")
        txtSendDir.Text = GetSetting("BKSendBHQ", "FTP", "SendDir", "")
        txtGetDir.Text = GetSetting("BKSendBHQ", "FTP", "GetDir", "")
        txtFtpPort.Text = GetSetting("BKSendBHQ", "FTP", "FtpPort", "")
        vItem = GetSetting("BKSendBHQ", "FTP", "HostIP2", "")
        If vItem <> "" Then txtHostIP2.Text = vItem
        vItem = GetSetting("BKSendBHQ", "FTP", "FtpPort2", "")
        If vItem <> "" Then txtFtpPort2.Text = vItem

ExitHere:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("fmAPsendBHQ_getFTPsetting")
        Resume ExitHere
    End Sub

    Private Sub cmdFtpPort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFtpPort.Click
        On Error GoTo ErrorHandler
        Dim vAns As String, vMsg As String, vKey As String

        vKey = ""
        If frmNumKey.ShowInput(vKey, _T("請輸入FTP連接埠號", ""), "") = False Then
            Exit Sub
        End If

        If vKey <> "" Then
            If InStr(1, vKey, ".") <> 0 Then
                vMsg = _T("連接埠不可有非數字的字元", "")
                frmMsg.ShowMsg(vMsg, "", False)
                GoTo ExitHere
            End If
        End If

        txtFtpPort.Text = vKey
        SaveSetting("BKSendBHQ", "FTP", "FtpPort", Trim(txtFtpPort.Text))

ExitHere:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("cmdFtpPort_Click")
        Resume ExitHere
    End Sub

    Private Sub txtSendDir_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

End Class
