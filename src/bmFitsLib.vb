''' <summary>The general helpers the forms call.</summary>
Public Module bmFitsLib
    ''' <summary>The text to show for psText; psKey names it in a caption table, none here.</summary>
    Public Function _T(ByVal psText As String, Optional ByVal psKey As String = "") As String
        Return psText
    End Function

    ''' <summary>Passes the captions of the form and all its controls through _T.</summary>
    Public Sub initCaption(ByVal poCtl As Control, Optional ByVal pbAll As Boolean = True)
        Dim loChild As Control
        poCtl.Text = _T(poCtl.Text)
        For Each loChild In poCtl.Controls
            initCaption(loChild, pbAll)
        Next
    End Sub

    ''' <summary>Writes the current error to gERRFile and shows it.</summary>
    Public Sub ErrorProc(ByVal psProc As String, Optional ByVal psExtra As String = "")
        Dim lsMsg As String = psProc & ": " & Err.Number & " " & Err.Description
        ErrorSave(psProc, psExtra)
        frmMsg.ShowMsg(lsMsg)
    End Sub

    ''' <summary>Writes the current error to gERRFile only.</summary>
    Public Sub ErrorSave(ByVal psProc As String, Optional ByVal psExtra As String = "")
        WriteText(Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & psProc & ": " & Err.Number & " " & Err.Description & " " & psExtra, gERRFile, True)
    End Sub

    ''' <summary>A timestamped line in gLOGFile.</summary>
    Public Sub WriteLog(ByVal psMsg As String)
        WriteText(Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & psMsg, gLOGFile, True)
    End Sub

    Public Sub WriteText(ByVal psText As String, ByVal psFile As String, Optional ByVal pbAppend As Boolean = False)
        On Error Resume Next
        If psFile = "" Then Exit Sub
        Using loWriter As New IO.StreamWriter(psFile, pbAppend, System.Text.Encoding.Default)
            loWriter.WriteLine(psText)
        End Using
    End Sub

    Public Sub DisplblMsg(ByVal poLabel As Label, ByVal psMsg As String, Optional ByVal piSeconds As Integer = 0)
        poLabel.Text = psMsg
        poLabel.Refresh()
    End Sub

    ''' <summary>Tested on the full path: Mono maps a drive path such as C:\X only in that form.</summary>
    Public Function FileExists(ByVal psFile As String) As Boolean
        Return psFile <> "" AndAlso IO.File.Exists(IO.Path.GetFullPath(psFile))
    End Function

    Public Function DirExists(ByVal psDir As Object) As Boolean
        Return "" & psDir <> "" AndAlso IO.Directory.Exists(IO.Path.GetFullPath(psDir))
    End Function

    ''' <summary>The parent folder: GetPath("C:\BK35\DAT") is "C:\BK35".</summary>
    Public Function GetPath(ByVal psPath As String) As String
        psPath = psPath.TrimEnd("\"c, "/"c)
        Return Left(psPath, Math.Max(psPath.LastIndexOfAny({"\"c, "/"c}), 0))
    End Function

    Public Function GetFileName(ByVal psPath As String) As String
        Return Mid(psPath, psPath.LastIndexOfAny({"\"c, "/"c}) + 2)
    End Function

    Public Function GetFileNameNoExt(ByVal psPath As String) As String
        Dim lsName As String = GetFileName(psPath)
        If InStrRev(lsName, ".") > 0 Then lsName = Left(lsName, InStrRev(lsName, ".") - 1)
        Return lsName
    End Function

    Public Function AddBackslash(ByVal psPath As Object, Optional ByVal psSep As String = "\") As String
        If RightFS(psPath, 1) = psSep Then Return psPath
        Return psPath & psSep
    End Function

    Public Function ValFS(ByVal pvValue As Object) As Double
        Return Val(Replace("" & pvValue, ",", ""))
    End Function

    ''' <summary>
    ''' Format for dates, date strings and numbers; takes the VB6 date codes too (YYYYMMDD,
    ''' YYYY/MM/DD HH:mm:SS).
    ''' </summary>
    Public Function FormatFS(ByVal pvValue As Object, ByVal psFormat As String) As String
        If IsNumeric(pvValue) Then Return Format(CDbl(pvValue), psFormat)
        If Not IsDate(pvValue) Then Return "" & pvValue
        psFormat = psFormat.Replace("Y", "y").Replace("D", "d").Replace("S", "s")
        Return Format(CDate(pvValue), psFormat)
    End Function

    Public Function LeftFS(ByVal pvText As Object, ByVal piLen As Integer) As String
        Return Left("" & pvText, piLen)
    End Function

    Public Function RightFS(ByVal pvText As Object, ByVal piLen As Integer) As String
        Return Right("" & pvText, piLen)
    End Function

    ''' <summary>The text without the quotes around it.</summary>
    Public Function UnQuot(ByVal pvText As Object) As String
        Dim lsText As String = Trim("" & pvText)
        If Len(lsText) >= 2 And (LeftFS(lsText, 1) = "'" Or LeftFS(lsText, 1) = """") And RightFS(lsText, 1) = LeftFS(lsText, 1) Then
            lsText = Mid(lsText, 2, Len(lsText) - 2)
        End If
        Return lsText
    End Function

    Public Sub DoEvents()
        Application.DoEvents()
    End Sub

    Public Sub Pause(ByVal pdSeconds As Double)
        Dim ldEnd As Date = Now.AddSeconds(pdSeconds)
        Do While Now < ldEnd
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>Runs a command line ("program arguments") and waits for it to end.</summary>
    Public Sub ShellAndWait(ByVal psCmd As String, Optional ByVal piStyle As Integer = 1, Optional ByVal piTimeout As Integer = 0)
        Dim liSpace As Integer = InStr(psCmd & " ", " ")
        Using loProc As Process = Process.Start(Left(psCmd, liSpace - 1), Mid(psCmd, liSpace + 1))
            If piTimeout > 0 Then loProc.WaitForExit(piTimeout) Else loProc.WaitForExit()
        End Using
    End Sub

    ''' <summary>Shows a text file in a window.</summary>
    Public Sub OpenTxtFile(ByVal psFile As String)
        Dim loForm As New Form With {.Text = psFile, .Width = 700, .Height = 500}
        loForm.Controls.Add(New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .Text = IO.File.ReadAllText(psFile, System.Text.Encoding.Default)})
        loForm.Show()
    End Sub

    Public Function GetComputerName() As String
        Return Environment.MachineName
    End Function

    ''' <summary>True only under a debugger.</summary>
    Public Function CheckIDE() As Boolean
        Return Debugger.IsAttached
    End Function

    Public Function CVDate(ByVal pvDate As Object) As Date
        Return CDate(pvDate)
    End Function

    ''' <summary>Puts the "|"-separated captions into the grid's header row.</summary>
    Public Sub FGSetHeader(ByVal poGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal psCaptions As String)
        Dim laCaption() As String = Split(psCaptions, "|")
        Dim liI As Integer
        If poGrid.Rows < 1 Then poGrid.Rows = 1
        For liI = 0 To Math.Min(UBound(laCaption), poGrid.Cols - 1)
            poGrid(0, liI) = laCaption(liI)
        Next
    End Sub
End Module

''' <summary>The running program: its folder, name and file date.</summary>
Public NotInheritable Class App
    Public Shared ReadOnly Property Path As String
        Get
            Return Application.StartupPath
        End Get
    End Property

    Public Shared ReadOnly Property EXEName As String
        Get
            Return IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath)
        End Get
    End Property

    Public Shared ReadOnly Property UpdateDate As String
        Get
            Return Format(IO.File.GetLastWriteTime(Application.ExecutablePath), "yyyy/MM/dd HH:mm:ss")
        End Get
    End Property
End Class

''' <summary>A thin helper over a grid, for filling file lists.</summary>
Public Class FitsGrid
    Private moGrid As C1.Win.C1FlexGrid.C1FlexGrid

    Public Sub New(ByVal poGrid As C1.Win.C1FlexGrid.C1FlexGrid)
        moGrid = poGrid
    End Sub

    Public Property Rows As Integer
        Get
            Return moGrid.Rows
        End Get
        Set(ByVal value As Integer)
            moGrid.Rows = value
        End Set
    End Property

    Public ReadOnly Property FixedRows As Integer
        Get
            Return moGrid.FixedRows
        End Get
    End Property

    Public Sub AddRow(ByVal psText As String)
        moGrid.AddItem(psText)
    End Sub

    ''' <summary>Widens the columns from piCol1 to piCol2 (-1: the last) to their longest text.</summary>
    Public Sub AutoSize(ByVal piCol1 As Integer, ByVal piCol2 As Integer)
        Dim liCol As Integer, liRow As Integer, liWidth As Integer
        If piCol2 < 0 Then piCol2 = moGrid.Cols - 1
        For liCol = piCol1 To piCol2
            liWidth = 0
            For liRow = 0 To moGrid.Rows - 1
                liWidth = Math.Max(liWidth, Len(CStr(moGrid(liRow, liCol))) * 9 + 8)
            Next
            moGrid.ColWidth(liCol) = liWidth
        Next
    End Sub
End Class
