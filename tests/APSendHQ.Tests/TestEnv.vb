<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What every test stands on: fresh store and menu databases loaded from db/*.sql, the globals
''' Sub Main fills, a working folder holding C:\BK35\{DAT,LOG,EXE}, and the FTP settings pointed at
''' the loopback server the test command runs on port 2121.
''' </summary>
Public Module TestEnv
    ''' <summary>
    ''' Appended to the database names and added to the FTP ports, so runs with different ids keep
    ''' separate databases and servers.
    ''' </summary>
    Public ReadOnly Id As String = Environment.GetEnvironmentVariable("APSENDHQ_TEST_ID")
    Public ReadOnly STORE_DB As String = "Host=127.0.0.1;Port=5432;Username=bk35;Password=bk35;Database=apsendhq_test" & Id
    Public ReadOnly MENU_DB As String = "Host=127.0.0.1;Port=5432;Username=bk35;Password=bk35;Database=apsendhq_menu_test" & Id
    Public Const HQ_DB As String = "Host=127.0.0.1;Port=3504;Username=idsa;Password=YOUR_PASSWORD;Database=idsa"
    Public ReadOnly Root As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../.."))
    Public ReadOnly FtpRoot As String = Environment.GetEnvironmentVariable("APSENDHQ_TEST_FTP")
    ''' <summary>
    ''' Reassigned by every Reset to a new temporary folder.
    ''' </summary>
    Public DatDir As String
    ''' <summary>
    ''' False until the first Reset in this process has recreated both databases.
    ''' </summary>
    Private mbReady As Boolean

    ''' <summary>Fresh databases, folders and settings; run at the start of each test.</summary>
    Public Sub Reset()
        If Not mbReady Then
            ' The first Reset connects to the postgres database and drops and recreates both test
            ' databases.
            Dim loAdmin As New FitsConnection("Host=127.0.0.1;Port=5432;Username=bk35;Password=bk35;Database=postgres")
            loAdmin.Open()
            For Each lsDb As String In {"apsendhq_test" & Id, "apsendhq_menu_test" & Id}
                loAdmin.Execute("DROP DATABASE IF EXISTS " & lsDb)
                loAdmin.Execute("CREATE DATABASE " & lsDb)
            Next
            loAdmin.Close()
            mbReady = True
        Else
            ' Later Resets only drop and recreate the public schema, which empties every table
            ' before the scripts reload them.
            Sql(STORE_DB, "DROP SCHEMA public CASCADE; CREATE SCHEMA public;")
            Sql(MENU_DB, "DROP SCHEMA public CASCADE; CREATE SCHEMA public;")
        End If
        Sql(STORE_DB, IO.File.ReadAllText(IO.Path.Combine(Root, "db/store.sql")))
        Sql(MENU_DB, IO.File.ReadAllText(IO.Path.Combine(Root, "db/menu.sql")))
        ' The store ID and operating date set here feed the file names tests expect, such as the
        ' date in StoreMenu's _OK name.
        Sql(STORE_DB, "DELETE FROM SysParam; INSERT INTO SysParam VALUES ('StoreID','001'),('OPDATE','2026/12/15')")

        ' A new GUID folder per Reset means files left by an earlier test are never seen.
        Dim lsWork As String = IO.Path.Combine(IO.Path.GetTempPath(), "apsendhq-" & Guid.NewGuid.ToString("N"))
        DatDir = lsWork & "/C:/BK35/DAT"
        For Each lsSub As String In {"DAT", "LOG", "EXE"}
            IO.Directory.CreateDirectory(lsWork & "/C:/BK35/" & lsSub)
        Next
        ' Relative paths used by the program resolve inside the new working folder.
        Environment.CurrentDirectory = lsWork
        For Each lsSub As String In {"StoreUp", "StoreGet", "StoreSS", "StoreDD"}
            ' Each server folder is deleted and recreated, so no file or .OK name from a previous
            ' test remains.
            If IO.Directory.Exists(FtpRoot & "/" & lsSub) Then IO.Directory.Delete(FtpRoot & "/" & lsSub, True)
            IO.Directory.CreateDirectory(FtpRoot & "/" & lsSub)
        Next
        ' The Mono registry under HOME holds the SaveSetting values; deleting it drops settings
        ' that earlier tests changed, such as FtpPort 1 or AutoSendPO.
        Dim lsRegistry As String = Environment.GetEnvironmentVariable("HOME") & "/.mono/registry"
        If IO.Directory.Exists(lsRegistry) Then IO.Directory.Delete(lsRegistry, True)
        SaveSetting("SYS", "ID", "IDMENUCNTSTR", MENU_DB)
        SaveSetting("AP7", "APSendHQ", "txtDir", DatDir)
        ' Both hosts point at the same server; the port is 2121 plus the id's value, so id "3"
        ' gives 2124.
        For Each lsKV As String In {"FtpHostIP=127.0.0.1", "FtpUserName=store", "FtpPassword=store", "SendDir=StoreUp", "GetDir=StoreGet", "FtpPort=" & (2121 + Val(Id)), "HostIP2=127.0.0.1", "FtpPort2=" & (2121 + Val(Id))}
            SaveSetting("BKSendBHQ", "FTP", Split(lsKV, "=")(0), Split(lsKV, "=")(1))
        Next

        goFC = New FitsConnection(STORE_DB)
        goFC.Open()
        gCnt = goFC
        ' gvCustApp is reset because single tests switch it to STL or TALNONOR.
        gStoreID = "001" : gOPDate = "2026/12/15" : gUserID = "tester" : gvCustApp = ""
        gLOGFile = lsWork & "/APSendHQ.LOG" : gERRFile = lsWork & "/APSendHQ.ERR"
        Dialogs.Shown.Clear()
    End Sub

    ''' <summary>
    ''' Opens and closes its own connection on each call; used for the menu database and the setup
    ''' scripts.
    ''' </summary>
    Public Function Sql(ByVal psCnt As String, ByVal psSQL As String) As FitsRS
        Dim loCnx As New FitsConnection(psCnt)
        loCnx.Open()
        Sql = loCnx.Execute(psSQL)
        loCnx.Close()
    End Function

    Public Function Scalar(ByVal psSQL As String) As String
        ' Reads the first column of the first row through the store connection.
        Return goFC.Execute(psSQL)(0)
    End Function

    Public Function ErrFile() As String
        ' Tests expect an empty result, meaning nothing was written to the error file.
        Return If(IO.File.Exists(gERRFile), IO.File.ReadAllText(gERRFile), "")
    End Function
End Module

''' <summary>
''' Answers the program's dialogs from the test itself: a timer on the test's thread presses, in
''' turn, the buttons given ("cmdYes", "txtInput=12" sets a text first); with nothing queued it
''' presses OK on a message. Shown keeps the text of every message and question seen.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    ''' <summary>
    ''' Shared, so it collects texts across the several Dialogs scopes of one test; Reset clears it.
    ''' </summary>
    Public Shared ReadOnly Shown As New List(Of String)
    Private ReadOnly moSteps As New Queue(Of String)
    ''' <summary>
    ''' A WinForms timer only ticks while messages are pumped on the test thread, which a modal
    ''' dialog's own loop does.
    ''' </summary>
    Private WithEvents moTimer As New Timer With {.Interval = 150}

    Public Sub New(ByVal ParamArray paSteps() As String)
        For Each lsStep As String In paSteps
            moSteps.Enqueue(lsStep)
        Next
        moTimer.Start()
    End Sub

    ''' <summary>
    ''' Each tick acts on at most one dialog and takes at most one step.
    ''' </summary>
    Private Sub moTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles moTimer.Tick
        For Each loForm As Form In Application.OpenForms
            ' Skips the main window and any hidden form, so only modal dialogs are touched.
            If Not loForm.Visible Or Not loForm.Modal Then Continue For
            Dim lsText As String = String.Join(" ", Texts(loForm))
            ' Peek rather than Dequeue, so the step leaves the queue only once a control for it
            ' has been found.
            Dim lsStep As String = If(moSteps.Count > 0, moSteps.Peek, "cmdOK")
            ' For "txtInput=12" the control name looked up is txtInput.
            Dim loCtl() As Control = loForm.Controls.Find(Split(lsStep, "=")(0), True)
            ' Mono's own dialogs (MsgBox, folder and file pickers) have unnamed buttons: "Yes", "OK", "Open".
            For Each loBtn As Control In loForm.Controls
                If loCtl.Length = 0 AndAlso TypeOf loBtn Is Button AndAlso loBtn.Text = lsStep Then loCtl = {loBtn}
            Next
            ' When neither a named control nor a button with that text exists, the form's cmdOK is
            ' used and the current step is still taken off the queue.
            If loCtl.Length = 0 Then loCtl = loForm.Controls.Find("cmdOK", True)
            ' A dialog with nothing to press is left for a later tick.
            If loCtl.Length = 0 Then Continue For
            If moSteps.Count > 0 Then moSteps.Dequeue()
            ' A set-text step neither records nor clicks; the next tick takes the following step
            ' on the same dialog.
            If lsStep.Contains("=") Then
                loCtl(0).Text = Split(lsStep, "=", 2)(1)
            Else
                ' The text is recorded only when a button is pressed, so each dialog shows up once
                ' in Shown.
                Shown.Add(lsText)
                CType(loCtl(0), Button).PerformClick()
            End If
            Exit For
        Next
    End Sub

    Private Shared Function Texts(ByVal poCtl As Control) As List(Of String)
        ' Depth first: the form's title comes first, then each child's text and its children's.
        Dim loTexts As New List(Of String) From {poCtl.Text}
        For Each loChild As Control In poCtl.Controls
            loTexts.AddRange(Texts(loChild))
        Next
        Return loTexts
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the timer keeps it from answering dialogs opened after the scope ends.
        moTimer.Stop()
    End Sub
End Class
