Imports System.IO
Partial Public Class fmAPSendHQ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These boxes mirror the values stored under BKSendBHQ\FTP. getFTPsetting fills them, and
    ''' cmdSetFTP writes back all of them except txtHostIP2. cmdSetFTP2 saves txtHostIP2, and
    ''' cmdSendHost2 reads it as the second host.
    ''' </summary>
    Friend WithEvents txtFtpPort As System.Windows.Forms.TextBox
    Friend WithEvents txtGetDir As System.Windows.Forms.TextBox
    Friend WithEvents txtSendDir As System.Windows.Forms.TextBox
    Friend WithEvents txtFtpPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtFtpUserName As System.Windows.Forms.TextBox
    Friend WithEvents txtFtpHostIP As System.Windows.Forms.TextBox
    Friend WithEvents txtHostIP2 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Replaces the contents of each table named in a store file with the rows that follow it. A
    ''' TABLECSV line names the table and the next line lists its columns. Every later line, up to
    ''' the next TABLECSV, is one row. FILEDATE lines are read but never inserted. Returns True only
    ''' after the commit.
    ''' </summary>
    Function LoadStoreMenu(ByVal pvFileName As String) As Boolean
        On Error GoTo ErrorHandler
        Dim aryString, vFieldList As Object, cRecord As Object, vFileDate As Object
        Dim vFieldValue As Object, vTableCsv As Object
        Dim reader As StreamReader
        Dim i

        ' This is also the result when the file is missing, and in that case the database is not
        ' touched at all.
        LoadStoreMenu = False
        If Not FileExists(pvFileName) Then Exit Function

        reader = New StreamReader(pvFileName, System.Text.Encoding.Default)
        ' The whole file loads, or nothing of it: a failure undoes every table it emptied.
        goFC.BeginTrans()
        Do While Not reader.EndOfStream

            cRecord = reader.ReadLine()

            ' Both markers are eight letters long. Mid from position 10 skips the marker and the
            ' one character after it, so "TABLECSV,MatList" yields "MatList".
            If LeftFS(cRecord, 8) = "FILEDATE" Then

                vFileDate = Mid(cRecord, 10)
            Else
                If LeftFS(cRecord, 8) = "TABLECSV" Then

                    vTableCsv = Mid(cRecord, 10)

                    ' The table is emptied before its header line is read, so a table named with
                    ' no rows after it is left empty.
                    If 1 = 1 Then '論是New table or Existing, Truncate to Zero
                        'SET TO ZERO
                        vSQL = "Delete from " & QuotName(vTableCsv) : goFC.Execute(vSQL, 0)

                        '123,PizzaCategory1
                        cRecord = reader.ReadLine()
                        ' A blank header line ends the whole file, not just this table. That table
                        ' stays empty, and everything loaded before it is still committed.
                        If Len(cRecord) < 1 Then Exit Do

                        '依FieldList 組 csv
                        aryString = Split(cRecord, ",")
                        ' Each header name goes through QuotName and joins the column list. That
                        ' list is reused for every row until the next TABLECSV line.
                        For i = 0 To UBound(aryString)
                            If i = 0 Then 'Field名稱
                                vFieldList = QuotName(aryString(0))
                            Else '累加
                                vFieldList = vFieldList & "," & QuotName(aryString(i))
                            End If
                        Next

                        '下一道 起INSERT
                        cRecord = reader.ReadLine()
                    End If

                End If

                '起INSERT
                aryString = Split(cRecord, ",")
                ' Each value becomes its own parameter, so a row of three values gives
                ' "@p0,@p1,@p2". Values are split on every comma, so no value may contain one, and
                ' each row needs as many values as the header has names.
                For i = 0 To UBound(aryString)
                    ' An empty value becomes the text NULL. A value starting with "#" has every
                    ' "#" turned into a single quote. Both changes happen before SQLValue, and its
                    ' result is the value bound to the parameter.
                    If Len(aryString(i)) < 1 Then aryString(i) = "NULL"
                    If LeftFS(aryString(i), 1) = "#" Then aryString(i) = Replace(aryString(i), "#", "'")
                    aryString(i) = SQLValue(aryString(i))
                    If i = 0 Then 'Field名稱
                        vFieldValue = "@p" & i
                    Else '累加
                        vFieldValue = vFieldValue & ",@p" & i
                    End If
                Next

                ' Table and column names are written into the statement text, while the values
                ' travel as parameters. vTableCsv and vFieldList therefore come from the last
                ' TABLECSV block read.
                vSQL = "INSERT INTO " & QuotName(vTableCsv)
                vSQL = vSQL & " ( " & vFieldList & " ) " 'PizzaCategoryID 自動
                vSQL = vSQL & " Values ( " & vFieldValue & " ) "
                ' The split values are passed in the same order as the column list, so value i
                ' fills column i.
                goFC.ExecuteParams(vSQL, 0, CType(aryString, String()))
            End If
        Loop
        goFC.CommitTrans()
        ' This log line is written only on success, after the commit.
        WriteAPLog(App.EXEName, "StoreMenu", _T("載入分店共用資料檔OK", ""), Nothing)
        LoadStoreMenu = True
ExitHere:
        On Error Resume Next
        goFC.RollbackTrans()
        reader.Close()
        Return LoadStoreMenu
ErrorHandler:
        ' Reports and shows the error, then resumes at ExitHere, so the reader is closed and False
        ' is returned.
        ErrorProc("fmAPSendHQ_LoadStoreMenu")
        Resume ExitHere
    End Function


    ''' <summary>
    ''' Adds the picked file to fgList with its full path in the first column. Cancelling the dialog
    ''' adds nothing.
    ''' </summary>
    Private Sub cmdAddFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddFile.Click
        On Error GoTo ErrorHandler
        Dim vItem

        With OpenFileDialog1
            .Filter = _T("txt檔案(*.txt)|*.txt|All Files (*.*)|*.*", "")
            Select Case .ShowDialog
                Case Windows.Forms.DialogResult.OK

                    ' The trailing tab gives the row a second, empty cell.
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

    ''' <summary>
    ''' After a folder is chosen, lists its files in fgList and the files of a sibling LOG folder in
    ''' fgDDLog. It then stores the folder under AP7\APSendHQ.
    ''' </summary>
    Private Sub cmdSelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectFile.Click
        On Error GoTo ErrorHandler
        Dim vDir

        If FolderBrowserDialog1.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            txtDir.Text = FolderBrowserDialog1.SelectedPath
            If txtDir.Text = "" Then GoTo ExitHere
            ListDirDDfiles(txtDir.Text, fgList)
            ' GetPath drops the last folder, so "C:\BK35\DAT" gives "C:\BK35\LOG". lblDDLog keeps
            ' this path as the folder cmdSendHost2 uploads from.
            vDir = GetPath(txtDir.Text) & "\LOG"
            If Not DirExists(vDir) Then
                ' With no LOG folder, the label is cleared and the grid is cut back to its header
                ' row. cmdSendHost2 then refuses to send.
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

    ''' <summary>
    ''' Fills pFG with one row per matching file: the bare name in column 0, an empty column 1 and
    ''' the full path in RowData. Groups go in a fixed order: DD, then PL and LL when their
    ''' parameters are on, PO and PT when msModPO is "Y", and then ORD, PAY, INV, CHK and SO.
    ''' </summary>
    Private Sub ListDirDDfiles(ByVal pvDir As String, ByVal pFG As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)
        On Error GoTo ErrorHandler
        Dim loDir As System.IO.DirectoryInfo
        Dim laDDFiles() As IO.FileInfo, loDDFile As IO.FileInfo
        Dim laPLFiles() As IO.FileInfo, loPLFile As IO.FileInfo
        Dim laLLFiles() As IO.FileInfo, loLLFile As IO.FileInfo
        Dim laPOFiles() As IO.FileInfo, loPOFile As IO.FileInfo
        Dim laPTFiles() As IO.FileInfo, loPTFile As IO.FileInfo
        Dim laORDFiles() As IO.FileInfo, loORDFile As IO.FileInfo
        Dim laPAYFiles() As IO.FileInfo, loPAYFile As IO.FileInfo
        Dim laINVFiles() As IO.FileInfo, loINVFile As IO.FileInfo
        Dim laCHKFiles() As IO.FileInfo, loCHKFile As IO.FileInfo
        Dim laSOFiles() As IO.FileInfo, loSOFile As IO.FileInfo
        Dim vItem, vMsg As String
        Dim vBKSendPL As String, vBKSendLL As String

        ' The grid is cut to its header before the folder check, so a missing folder leaves an
        ' empty list rather than the previous one.
        pFG.Rows = 1
        If Not DirExists(pvDir) Then Exit Sub

        vMsg = ""
        loDir = New System.IO.DirectoryInfo(pvDir)
        laDDFiles = loDir.GetFiles("DD*.txt")

        For Each loDDFile In laDDFiles
            vItem = ""
            vItem = vItem & loDDFile.Name & vbTab
            vItem = vItem & ""
            pFG.AddItem(vItem)
            pFG.RowData(pFG.Rows - 1) = loDDFile.FullName '放 fullpath
        Next loDDFile

        ' A missing BKSendPL parameter counts as "N". A stored value is upper-cased, so "y" also
        ' turns on the PL files. BKSendLL below works the same way.
        If Not GetParamValue("BKSendPL", vBKSendPL, Nothing) Then vBKSendPL = "N" Else vBKSendPL = UCase(vBKSendPL)
        If vBKSendPL = "Y" Then
            '2013.03.25 PL檔
            laPLFiles = loDir.GetFiles("PL*.txt")
            For Each loPLFile In laPLFiles
                vItem = ""
                vItem = vItem & loPLFile.Name & vbTab
                vItem = vItem & ""
                pFG.AddItem(vItem)
                pFG.RowData(pFG.Rows - 1) = loPLFile.FullName '放 fullpath
            Next loPLFile
        End If

        If Not GetParamValue("BKSendLL", vBKSendLL, Nothing) Then vBKSendLL = "N" Else vBKSendLL = UCase(vBKSendLL)
        If vBKSendLL = "Y" Then
            '2013.03.25 LL檔
            laLLFiles = loDir.GetFiles("LL*.txt")
            For Each loLLFile In laLLFiles
                vItem = ""
                vItem = vItem & loLLFile.Name & vbTab
                vItem = vItem & ""
                pFG.AddItem(vItem)
                pFG.RowData(pFG.Rows - 1) = loLLFile.FullName '放 fullpath
            Next loLLFile
        End If

        ' msModPO is compared as it stands, with no upper-casing, so only an upper-case "Y" adds
        ' the PO and PT files.
        If msModPO = "Y" Then
            '2013.04.05 PO檔
            laPOFiles = loDir.GetFiles("PO*.txt")
            For Each loPOFile In laPOFiles
                vItem = ""
                vItem = vItem & loPOFile.Name & vbTab
                vItem = vItem & ""
                pFG.AddItem(vItem)
                pFG.RowData(pFG.Rows - 1) = loPOFile.FullName '放 fullpath
            Next loPOFile

            '2013.04.05 PT檔
            laPTFiles = loDir.GetFiles("PT*.txt")
            For Each loPTFile In laPTFiles
                vItem = ""
                vItem = vItem & loPTFile.Name & vbTab
                vItem = vItem & ""
                pFG.AddItem(vItem)
                pFG.RowData(pFG.Rows - 1) = loPTFile.FullName '放 fullpath
            Next loPTFile
        End If

        '2013.03.21 ORD檔
        laORDFiles = loDir.GetFiles("ORD*.txt")
        ' From here on, each group is listed whatever the parameters say.
        For Each loORDFile In laORDFiles
            vItem = ""
            vItem = vItem & loORDFile.Name & vbTab
            vItem = vItem & ""
            pFG.AddItem(vItem)
            pFG.RowData(pFG.Rows - 1) = loORDFile.FullName '放 fullpath
        Next loORDFile

        '2013.03.15 PAY檔 
        laPAYFiles = loDir.GetFiles("PAY*.txt")
        For Each loPAYFile In laPAYFiles
            vItem = ""
            vItem = vItem & loPAYFile.Name & vbTab
            vItem = vItem & ""
            pFG.AddItem(vItem)
            pFG.RowData(pFG.Rows - 1) = loPAYFile.FullName '放 fullpath
        Next loPAYFile

        '2013.03.25 INV檔
        laINVFiles = loDir.GetFiles("INV*.txt")
        For Each loINVFile In laINVFiles
            vItem = ""
            vItem = vItem & loINVFile.Name & vbTab
            vItem = vItem & ""
            pFG.AddItem(vItem)
            pFG.RowData(pFG.Rows - 1) = loINVFile.FullName '放 fullpath
        Next loINVFile

        '2013.03.06 CHK檔
        laCHKFiles = loDir.GetFiles("CHK*.txt")
        For Each loCHKFile In laCHKFiles
            vItem = ""
            vItem = vItem & loCHKFile.Name & vbTab
            vItem = vItem & ""
            pFG.AddItem(vItem)
            pFG.RowData(pFG.Rows - 1) = loCHKFile.FullName '放 fullpath
        Next loCHKFile

        '2013.04.17 SO 檔
        laSOFiles = loDir.GetFiles("SO*.txt")
        For Each loSOFile In laSOFiles
            vItem = ""
            vItem = vItem & loSOFile.Name & vbTab
            vItem = vItem & ""
            pFG.AddItem(vItem)
            pFG.RowData(pFG.Rows - 1) = loSOFile.FullName '放 fullpath
        Next loSOFile

ExitHere:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("fmBKsendBHQ_ListDirDDfiles")
        Resume ExitHere
    End Sub

    ''' <summary>
    ''' Saves the six FTP boxes, trimmed, under BKSendBHQ\FTP. It then reloads them through
    ''' getFTPsetting, so the boxes show exactly what was stored. The second host and its port are
    ''' not saved here.
    ''' </summary>
    Private Sub cmdSetFTP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetFTP.Click
        On Error GoTo ErrorHandler
        Dim vMsg As String

        SaveSetting("BKSendBHQ", "FTP", "FtpHostIP", Trim(txtFtpHostIP.Text))
        SaveSetting("BKSendBHQ", "FTP", "FtpUserName", Trim(txtFtpUserName.Text))
        SaveSetting("BKSendBHQ", "FTP", "FtpPassword", Trim(txtFtpPassword.Text))
        SaveSetting("BKSendBHQ", "FTP", "SendDir", Trim(txtSendDir.Text))
        SaveSetting("BKSendBHQ", "FTP", "GetDir", Trim(txtGetDir.Text))
        SaveSetting("BKSendBHQ", "FTP", "FtpPort", Trim(txtFtpPort.Text))
        vMsg = _T("寫入完成", "") : DisplblMsg(lblMsg, vMsg, 0)

        getFTPsetting()

ExitHere:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ErrorProc("fmAPsendBHQ_cmdSetFTP_Click")
        Resume ExitHere
    End Sub

    ''' <summary>
    ''' Loads the stored FTP values into the boxes. Any of the first six values that was never
    ''' stored gives an empty box.
    ''' </summary>
    Private Sub getFTPsetting()
        On Error GoTo ErrorHandler
        Dim vItem As Object

        txtFtpHostIP.Text = GetSetting("BKSendBHQ", "FTP", "FtpHostIP", "")
        txtFtpUserName.Text = GetSetting("BKSendBHQ", "FTP", "FtpUserName", "")
        txtFtpPassword.Text = GetSetting("BKSendBHQ", "FTP", "FtpPassword", "")
        txtSendDir.Text = GetSetting("BKSendBHQ", "FTP", "SendDir", "")
        txtGetDir.Text = GetSetting("BKSendBHQ", "FTP", "GetDir", "")
        txtFtpPort.Text = GetSetting("BKSendBHQ", "FTP", "FtpPort", "")
        ' HostIP2 and FtpPort2 replace the box text only when a value is stored. An unset value
        ' leaves whatever the box already shows.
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

    ''' <summary>
    ''' Asks for a port on the number pad and saves it at once. Only a dot is refused, so an empty
    ''' result is accepted and clears the stored port.
    ''' </summary>
    Private Sub cmdFtpPort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFtpPort.Click
        On Error GoTo ErrorHandler
        Dim vMsg As String, vKey As String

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
