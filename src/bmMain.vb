Module bmMain
    ''' <summary>
    ''' Reads the settings, opens the store database into goFC, fills the globals from its
    ''' parameters and runs the main window.
    ''' </summary>
    Public Sub Main()
        On Error GoTo ErrorHandler
        gLOGFile = App.Path & "\" & App.EXEName & ".LOG"
        gERRFile = App.Path & "\" & App.EXEName & ".ERR"
        gUserID = Environment.UserName
        gIDMENUCNTSTR = GetSetting("SYS", "ID", "IDMENUCNTSTR", "")
        goFC = New FitsConnection(GetSetting("SYS", "ID", "CNTSTR", ""))
        If Not goFC.Open() Then
            frmMsg.ShowMsg(_T("無法連結資料庫"))
            Exit Sub
        End If
        gCnt = goFC
        GetParamValue("StoreID", gStoreID)
        GetParamValue("OPDATE", gOPDate)
        GetParamValue("CustApp", gvCustApp)
        Application.Run(New fmAPSendHQ)
        Exit Sub
ErrorHandler:
        ErrorProc("Main")
    End Sub
End Module
