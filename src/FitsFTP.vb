'------------------------------------------------------
'   FitsFTP
'   FTP client on System.Net.FtpWebRequest. Each request is a session of its own, so the
'   class keeps the current server folder and builds ftp://host:port/<folder>/<name>.
'------------------------------------------------------
Public Class FitsFTP
    ''' <summary>
    ''' Host, user and password go into every request that NewRequest builds; msPort stays a string
    ''' because it is pasted straight into the request URL.
    ''' </summary>
    Private msHost As String, msUser As String, msPassword As String, msPort As String
    ''' <summary>
    ''' Copied into UsePassive on each request; only "Y" in any case, after trimming, turns it on,
    ''' so "yes" or "1" leave it False.
    ''' </summary>
    Private mbPassive As Boolean
    Private msCurDir As String = ""     ' "" is the root, else "/a/b"
    ''' <summary>
    ''' Set only by the parameterless constructor, so an instance made from explicit settings
    ''' reports empty SendDir and GetDir.
    ''' </summary>
    Private msSendDir As String = "", msGetDir As String = ""

    Public Sub New()
        ' The saved FTP settings; an empty port means 21.
        Me.New(GetSetting("BKSendBHQ", "FTP", "FtpHostIP", ""), GetSetting("BKSendBHQ", "FTP", "FtpUserName", ""),
               GetSetting("BKSendBHQ", "FTP", "FtpPassword", ""), GetSetting("BK3", "BKSendBHQ", "chkPassiveMode", ""),
               GetSetting("BKSendBHQ", "FTP", "FtpPort", ""))
        ' These are set after the chained Me.New call, which VB requires to be the constructor's
        ' first statement.
        msSendDir = GetSetting("BKSendBHQ", "FTP", "SendDir", "")
        msGetDir = GetSetting("BKSendBHQ", "FTP", "GetDir", "")
    End Sub

    Public Sub New(ByVal psHost As String, ByVal psUser As String, ByVal psPassword As String, ByVal psPassive As String, ByVal psPort As String)
        msHost = Trim(psHost)
        msUser = psUser
        msPassword = psPassword
        mbPassive = (UCase(Trim(psPassive)) = "Y")
        ' An empty port is the saved FtpPort, else 21.
        msPort = Trim(psPort)
        If msPort = "" Then msPort = Trim(GetSetting("BKSendBHQ", "FTP", "FtpPort", ""))
        If msPort = "" Then msPort = "21"
    End Sub

    Public ReadOnly Property SendDir() As String
        Get
            Return msSendDir
        End Get
    End Property

    Public ReadOnly Property GetDir() As String
        Get
            Return msGetDir
        End Get
    End Property

    Private Function NewRequest(ByVal psPath As String, ByVal psMethod As String) As System.Net.FtpWebRequest
        Dim loReq As System.Net.FtpWebRequest
        loReq = System.Net.WebRequest.Create("ftp://" & msHost & ":" & msPort & psPath)
        loReq.Method = psMethod
        loReq.Credentials = New System.Net.NetworkCredential(msUser, msPassword)
        loReq.UsePassive = mbPassive
        loReq.UseBinary = True
        loReq.KeepAlive = False
        loReq.Timeout = 30000
        Return loReq
    End Function

    Public Function Open() As Boolean
        On Error GoTo ERR_PROC
        Open = False
        msCurDir = ""
        ' PWD is sent only to prove the server answers and accepts the login; nothing is kept open
        ' afterwards.
        NewRequest("/", System.Net.WebRequestMethods.Ftp.PrintWorkingDirectory).GetResponse().Close()
        Open = True
EXIT_PROC:
        Exit Function
ERR_PROC:
        ErrorSave("FitsFTP_Open", msHost & ":" & msPort & " " & Err.Description)
        Resume EXIT_PROC
    End Function

    Public Function ChDir(ByVal psPath As String) As Boolean
        ' "/a" is taken from the root, "a" from the current folder.
        On Error GoTo ERR_PROC
        Dim lsDir As String
        ChDir = False
        lsDir = Replace(Trim(psPath), "\", "/")
        ' For example, from msCurDir "/in" the input "sub\x\" becomes "sub/x/", then "/in/sub/x/",
        ' and finally "/in/sub/x". From the root, "a" becomes "/a".
        If Left(lsDir, 1) <> "/" Then lsDir = msCurDir & "/" & lsDir
        Do While InStr(lsDir, "//") > 0
            lsDir = Replace(lsDir, "//", "/")
        Loop
        ' A bare "/" ends up as "", which is the same form msCurDir uses for the root.
        If Right(lsDir, 1) = "/" Then lsDir = Left(lsDir, Len(lsDir) - 1)
        ' Listing the folder fails (550) when it does not exist.
        NewRequest(lsDir & "/", System.Net.WebRequestMethods.Ftp.ListDirectory).GetResponse().Close()
        ' The folder changes only after the listing succeeds, so a failed ChDir keeps the previous
        ' folder.
        msCurDir = lsDir
        ChDir = True
EXIT_PROC:
        Exit Function
ERR_PROC:
        ErrorSave("FitsFTP_ChDir", psPath & " " & Err.Description)
        Resume EXIT_PROC
    End Function

    Public Function PutFile(ByVal psLocalFile As String, ByVal psRemoteName As String, ByRef psErrMsg As String) As Boolean
        On Error GoTo ERR_PROC
        Dim loReq As System.Net.FtpWebRequest
        Dim loStream As IO.Stream
        Dim laData() As Byte
        PutFile = False
        psErrMsg = ""
        ' The whole local file is read into memory and uploaded into the current folder under
        ' psRemoteName.
        laData = IO.File.ReadAllBytes(psLocalFile)
        loReq = NewRequest(msCurDir & "/" & psRemoteName, System.Net.WebRequestMethods.Ftp.UploadFile)
        loReq.ContentLength = laData.Length
        loStream = loReq.GetRequestStream()
        loStream.Write(laData, 0, laData.Length)
        loStream.Close()
        ' Reading the response is what waits for the server's reply to the upload, so errors
        ' raised there still make PutFile return False.
        loReq.GetResponse().Close()
        PutFile = True
EXIT_PROC:
        Exit Function
ERR_PROC:
        psErrMsg = Err.Description
        ErrorSave("FitsFTP_PutFile", psLocalFile & " " & Err.Description)
        Resume EXIT_PROC
    End Function

    Public Function GetFile(ByVal psLocalDir As String, ByVal psPattern As String, ByVal poList As List(Of String), ByRef psErrMsg As String) As Boolean
        Return GetFiles(psLocalDir, psPattern, poList, psErrMsg, False)
    End Function

    ''' <summary>
    ''' Each fetched file is renamed to name.OK, so a later call with a pattern such as "*.TXT" no
    ''' longer matches "A.TXT.OK".
    ''' </summary>
    Public Function GetRenameFile(ByVal psLocalDir As String, ByVal psPattern As String, ByVal poList As List(Of String), ByRef psErrMsg As String) As Boolean
        Return GetFiles(psLocalDir, psPattern, poList, psErrMsg, True)
    End Function

    Private Function GetFiles(ByVal psLocalDir As String, ByVal psPattern As String, ByVal poList As List(Of String), ByRef psErrMsg As String, ByVal pbRename As Boolean) As Boolean
        ' True when the folder could be listed; a file that fails leaves its error in psErrMsg.
        On Error GoTo ERR_PROC
        Dim loReader As IO.StreamReader
        Dim loNames As New List(Of String)
        Dim lsName As String
        GetFiles = False
        psErrMsg = ""
        ' The whole listing is read and closed before any download starts.
        loReader = New IO.StreamReader(NewRequest(msCurDir & "/", System.Net.WebRequestMethods.Ftp.ListDirectory).GetResponse().GetResponseStream())
        Do While Not loReader.EndOfStream
            lsName = Trim(loReader.ReadLine())
            ' A listed entry such as "in/a.txt" is cut to "a.txt".
            lsName = Mid(lsName, InStrRev(lsName, "/") + 1)
            ' Both sides are upper-cased, so "*.txt" matches "A.TXT"; Like also treats ?, # and [
            ' ] in psPattern as wildcards.
            If lsName <> "" And UCase(lsName) Like UCase(psPattern) Then loNames.Add(lsName)
        Loop
        loReader.Close()
        For Each lsName In loNames
            ' A failed file does not stop the loop; only the files that were downloaded reach
            ' poList, and psErrMsg keeps the last failure's message.
            If FetchFile(lsName, psLocalDir & "\" & lsName, pbRename, psErrMsg) Then poList.Add(lsName)
        Next
        ' This is True even if every download failed, so callers must look at poList or psErrMsg.
        GetFiles = True
EXIT_PROC:
        Exit Function
ERR_PROC:
        psErrMsg = Err.Description
        ErrorSave("FitsFTP_GetFiles", psPattern & " " & Err.Description)
        Resume EXIT_PROC
    End Function

    Private Function FetchFile(ByVal psName As String, ByVal psLocalFile As String, ByVal pbRename As Boolean, ByRef psErrMsg As String) As Boolean
        ' Downloads one file of the current folder; with pbRename it becomes name.OK on the server.
        On Error GoTo ERR_PROC
        Dim loReq As System.Net.FtpWebRequest
        Dim loResp As System.Net.FtpWebResponse
        Dim loOut As IO.FileStream
        FetchFile = False
        loResp = NewRequest(msCurDir & "/" & psName, System.Net.WebRequestMethods.Ftp.DownloadFile).GetResponse()
        ' File.Create overwrites an existing local file of the same name.
        loOut = IO.File.Create(psLocalFile)
        loResp.GetResponseStream().CopyTo(loOut)
        loOut.Close()
        loResp.Close()
        ' The rename runs only after a complete download, so a file whose download failed is never
        ' marked .OK.
        If pbRename Then
            loReq = NewRequest(msCurDir & "/" & psName, System.Net.WebRequestMethods.Ftp.Rename)
            loReq.RenameTo = msCurDir & "/" & psName & ".OK"
            loReq.GetResponse().Close()
        End If
        FetchFile = True
EXIT_PROC:
        ' Resume Next makes these Close calls harmless when the objects are already closed or were
        ' never set.
        On Error Resume Next
        loOut.Close()
        loResp.Close()
        Exit Function
ERR_PROC:
        psErrMsg = psName & ": " & Err.Description
        ErrorSave("FitsFTP_FetchFile", psName & " " & Err.Description)
        Resume EXIT_PROC
    End Function

    Public Sub Close()
        ' No connection is kept between requests; only the folder is reset.
        msCurDir = ""
    End Sub
End Class
