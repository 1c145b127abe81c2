' Wraps the program's network access: text requests through WebRequest, binary and FTP file
' transfers through one shared WebClient, and FTP size, list, download and delete calls through
' FtpWebRequest. GetIntData is the central text fetcher. IsEquipInEDB and GetWebPagePhotoList
' build URLs on BaseUrl, hand them to it and search the returned HTML. Results and failures come
' back through ByRef arguments, with ErrMsg carrying a user-facing message, instead of through
' exceptions. The shared WebClient, timer and last download name persist between calls, and most
' methods write to frmMain's status bar and progress bar as they go.
Option Explicit On
Imports System.IO
Imports System.Net
Imports System.Windows.Forms

Partial Module modIntData

    ''' <summary>
    ''' Timeout in seconds for the FTP methods and the photo list, which multiply it by 1000 for
    ''' request timeouts; it stays zero unless assigned.
    ''' </summary>
    Public gblTimeOut As Integer
    ''' <summary>
    ''' Forms timer whose Tick handler cancels the pending WebClient operation; it is also stopped
    ''' when a file download completes.
    ''' </summary>
    Private ReadOnly tmr As New Timer
    ''' <summary>
    ''' One WebClient is shared by the binary download, async download and upload methods, so
    ''' headers, credentials and handlers set by one call remain for the next; FtpDnldFile replaces
    ''' it after a failure.
    ''' </summary>
    Private WithEvents WC As New System.Net.WebClient
    ''' <summary>
    ''' Local file name of the latest FtpDnldFile request, kept at module level after that call
    ''' returns.
    ''' </summary>
    Private strDLFileName As String

    ''' <summary>
    ''' Returns True when a request to the root of BaseUrl gets any response; GetResponse throws on
    ''' failed connections and on error statuses such as 404 or 500, and every exception maps to
    ''' False.
    ''' </summary>
    Public Function IsWebConnected(Optional strURI As String = "https://www.google.com") As Boolean

        Dim objUri As Uri = New Uri(BaseUrl & "/")
        Dim webReq As WebRequest

        webReq = WebRequest.Create(objUri)
        ' TLS 1.2 is set process-wide before sending, so it also applies to every later request in
        ' the program.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        ' Proxy credentials come from the signed-in Windows account, so an authenticating proxy
        ' can pass the request.
        webReq.Proxy.Credentials = CredentialCache.DefaultCredentials

        Try
            Dim resp As WebResponse = webReq.GetResponse()
            resp.Close()
            webReq = Nothing
            Return True
        Catch ex As Exception
            'I don't care why it failed
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Splits the first argument into a three-character equipment code and the remaining serial:
    ''' "ABC 12345" gives ecode=ABC and a search for "&lt;td&gt;12345" in the returned HTML table. A
    ''' failed request leaves no such match in the text, so the result is then False.
    ''' </summary>
    Public Function IsEquipInEDB(ByRef strCodeNSerial As String, intTimeOut As Integer) As Boolean
        ' Equip table has all equipment (even of unknown alpha) while rilist table has registered equipment only.
        ' So be sure and check rilist table to see if equipment is registered with NGS.
        Dim strErrMsg As String = ""
        Dim strTXD As String = ""
        Dim strData As String = ""

        IsEquipInEDB = False

        strTXD = BaseUrl & "/get_rilist/rilist?ecode=" & Left(strCodeNSerial, 3)
        GetIntData(strTXD, strData, intTimeOut, 3, strErrMsg)
        If InStr(1, strData, "<td>" & Trim(Mid(strCodeNSerial, 4))) > 0 Then IsEquipInEDB = True

    End Function
    ''' <summary>
    ''' Makes up to intRetrys + 1 attempts, matching each response body or exception message against
    ''' known server messages. Fatal messages end the loop, transient ones wait and retry, and
    ''' unrecognized text counts as success. On return strRXD holds the body or the last error text,
    ''' and ErrMsg is empty on success.
    ''' </summary>
    Public Sub GetIntData(strTXD As String, ByRef strRXD As String, intTimeOut As Integer, intRetrys As Integer, ByRef ErrMsg As String)
        '---------------------------------------------------------------------------------+
        ' Purpose: Request data from a url and return the response text
        ' Passed:  strTXD    - the request url
        '          strRXD    - the response text
        '          intTimeOut - value (in sec) when we assume too long
        '          intRetrys -  how many times to retry when an error occurs
        ' Returns: ErrMsg   - Error messsage (if any)
        ' Note: Uses System.Net.WebRequest/Response
        '---------------------------------------------------------------------------------+

        Dim strEmailMsg As String = "STARTED: " & TimeOfDay.ToString("HH:mm:ss") & " " & Today.ToString("ddd dd MMMM yyyy") & vbCrLf
        Dim i As Short
        ' Start time is read only by the outer Catch to report how many seconds passed before the
        ' failure.
        Dim StartTime As Date = Now
        Dim strText As String = ""
        Dim intTimeTillRetryEnds As Integer
        Dim StartPos As Integer, EndPos As Integer
        Dim req As System.Net.HttpWebRequest
        Dim resp As System.Net.HttpWebResponse
        Dim responseStream As StreamReader

        ' Timeouts below 30 seconds are raised to 30, so 10 becomes 30 and the request timeout
        ' 30000 ms.
        If intTimeOut < 30 Then intTimeOut = 30
        If My.Computer.Network.IsAvailable = False Then
            ErrMsg = "No internet connection"
            Exit Sub
        End If

        Try
            strRXD = ""
            ' An empty URL returns with strRXD cleared and ErrMsg, cursor and status text as they
            ' were.
            If strTXD = "" Then Exit Sub
            ' The current status text is saved and restored after the loop, so a caller's message
            ' survives; the placeholder appears only when the bar was empty.
            strText = frmMain.sbStatusBar.Items(0).Text
            If strText = "" Then frmMain.sbStatusBar.Items(0).Text = "Retrieving data ..."
            ' DoEvents lets the status bar repaint before the blocking request starts.
            Application.DoEvents()
            Cursor.Current = Cursors.WaitCursor
            ServicePointManager.Expect100Continue = True
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            ' The counter runs from 0 to intRetrys inclusive, so intRetrys 3 allows four attempts.
            For i = 0 To intRetrys
                ' A new request for each attempt, as a used request only returns its first result.
                req = WebRequest.Create(strTXD)
                req.Proxy.Credentials = CredentialCache.DefaultCredentials
                req.UserAgent = "Mozilla/5.0 (Windows; U; MSIE 9.0; Windows NT 9.0; en-US)"
                ' Seconds are converted to the milliseconds the request expects.
                req.Timeout = intTimeOut * 1000
                If req.Timeout = 0 Then req.Timeout = 100000

                ErrMsg = ""
                Try
                    resp = req.GetResponse
                    responseStream = New StreamReader(resp.GetResponseStream)
                    strRXD = responseStream.ReadToEnd
                    responseStream.Close()
                    'Succeeded so break out of retry loop
                Catch
                    ' The exception message is put in front of any earlier text, such as "The
                    ' operation has timed out -> ", so the checks below classify exceptions and
                    ' server error pages the same way.
                    strRXD = Err.Description & " -> " & strRXD
                    If i < intRetrys Then
                        strEmailMsg = strEmailMsg & strRXD & " Retrying..." & vbCrLf
                    Else
                        strEmailMsg = strEmailMsg & strRXD & vbCrLf
                    End If
                End Try

                ' Checks run in order and the first match wins; branches ending in Exit For stop
                ' retrying at once, while those without it fall through to the retry wait below.
                If InStr(1, UCase(strRXD), "GOVERNMENT SHUTDOWN") > 0 Then
                    ErrMsg = "Government Shutdown"
                    strEmailMsg = strEmailMsg & strRXD & vbCrLf
                    Exit For
                End If

                If InStr(strRXD, "Unable to connect to dbORA-28040") > 0 Then
                    ErrMsg = "The NGS IDB may be off line." & vbCrLf & "Please retry later."
                    strEmailMsg = strEmailMsg & strRXD & vbCrLf
                    Exit For
                End If

                If InStr(strRXD, "(404) Not Found") > 0 Then
                    ErrMsg = strRXD
                    strEmailMsg = strEmailMsg & strRXD & vbCrLf
                    Exit For
                End If

                If InStr(strRXD, "not a valid month") > 0 Then
                    ErrMsg = "Error: ORA-01843: not a valid month"
                    strEmailMsg = strEmailMsg & strRXD & vbCrLf
                    Exit For
                End If

                If InStr(1, UCase(strRXD), "FORBIDDEN") > 0 Then
                    strEmailMsg = strEmailMsg & strRXD & vbCrLf
                    ErrMsg = "Server problem." & vbCrLf & "Try again later."
                    Exit For

                ElseIf InStr(1, UCase(strRXD), "MISSING OR BAD PARAMETERS") > 0 Then
                    strEmailMsg = strEmailMsg & strRXD & vbCrLf
                    ErrMsg = "Bad or missing parameters:" & vbCrLf & strTXD
                    Exit For

                ElseIf InStr(1, UCase(strRXD), "INCORRECT SYNTAX") > 0 Then
                    ErrMsg = "Incorrect syntax:" & vbCrLf & strTXD
                    Exit For

                ElseIf InStr(1, UCase(strRXD), "INPUT INCOMPLETE") > 0 Then
                    strEmailMsg = strEmailMsg & strRXD & vbCrLf
                    ErrMsg = "Invalid input data!"
                    Exit For

                ElseIf InStr(1, UCase(strRXD), "THE REQUESTED RESOURCE") > 0 Then
                    strEmailMsg = strEmailMsg & strRXD & " " & TimeOfDay.ToString("HH:mm:ss") & vbCrLf
                    ' If "Status 404 -" is absent InStr gives 0 and StartPos becomes 13; Math.Max
                    ' keeps the length at zero when no "<" follows. For "Status 404 - /foo</h1>"
                    ' StartPos lands after the dash and space, and "/foo" is extracted.
                    StartPos = InStr(1, strRXD, "Status 404 -") + 13
                    EndPos = InStr(StartPos, strRXD, "<")
                    ErrMsg = "The requested resource (" & Mid(strRXD, StartPos, Math.Max(EndPos - StartPos, 0)) & ") is unavailable."
                    Exit For

                ElseIf InStr(1, UCase(strRXD), "RESULT OF STRING CONCATENATION IS TOO LONG") > 0 Then
                    strEmailMsg = strEmailMsg & strRXD & vbCrLf
                    ErrMsg = "RESULT OF STRING CONCATENATION IS TOO LONG"
                    Exit For

                ElseIf InStr(1, UCase(strRXD), "MAXIMUM OPEN CURSORS EXCEEDED") > 0 Then
                    strEmailMsg = strEmailMsg & strRXD & vbCrLf
                    ErrMsg = "MAXIMUM OPEN CURSORS EXCEEDED"
                    Exit For

                ElseIf InStr(1, UCase(strRXD), "TEMPORARILY UNAVAILABLE") <> 0 Then
                    strEmailMsg = strEmailMsg & strRXD & " " & TimeOfDay.ToString("HH:mm:ss") & vbCrLf
                    ErrMsg = "Server is temporarily unavailable!"
                    Exit For

                ElseIf InStr(1, UCase(strRXD), "SERVER UNAVAILABLE") <> 0 Then
                    strEmailMsg = strEmailMsg & strRXD & " " & TimeOfDay.ToString("HH:mm:ss") & vbCrLf
                    ErrMsg = strRXD
                    Exit For

                ElseIf strRXD = "" Then
                    strEmailMsg = strEmailMsg & "No data returned - retrying " & TimeOfDay.ToString("HH:mm:ss") & vbCrLf
                    ErrMsg = "No data returned."

                ElseIf InStr(1, UCase(strRXD), "ERROR REPORT") > 0 Then
                    strEmailMsg = strEmailMsg & strRXD & vbCrLf
                    ErrMsg = "Error running servlet." & vbCrLf & "Contact NGS to report problem."
                    Exit For

                ElseIf InStr(1, UCase(strRXD), "STREAM WAS NOT READABLE") > 0 Then
                    strEmailMsg = strEmailMsg & strRXD & vbCrLf
                    My.Computer.Clipboard.SetText(strTXD)
                    ErrMsg = "Stream was not readable!" & vbCrLf & "Transmit string: " & strTXD
                    Exit For

                ElseIf InStr(1, UCase(strRXD), "ERROR:") > 0 Then
                    strEmailMsg = strEmailMsg & strRXD & vbCrLf
                    ' The +7 skips "ERROR:" and the character after it; the message is then cut at
                    ' the first line feed found from its second character, stripped of CR, LF and
                    ' closing font and paragraph tags, and prefixed with the URL. This branch
                    ' keeps retrying.
                    ErrMsg = Mid(strRXD, InStr(1, UCase(strRXD), "ERROR:") + 7)
                    If InStr(2, ErrMsg, vbLf) > 0 Then ErrMsg = Left(ErrMsg, InStr(2, ErrMsg, vbLf))
                    ErrMsg = Replace(ErrMsg, vbCr, "")
                    ErrMsg = Replace(ErrMsg, vbLf, "")
                    ErrMsg = Replace(ErrMsg, "</font>", "")
                    ErrMsg = Replace(ErrMsg, "</p>", "")
                    ErrMsg = strTXD & vbCrLf & ErrMsg

                ElseIf InStr(1, UCase(strRXD), "UNABLE TO CONNECT TO THE DATABASE") > 0 Then
                    strEmailMsg = strEmailMsg & strRXD & " " & TimeOfDay.ToString("HH:mm:ss") & vbCrLf
                    ErrMsg = "Unable to connect to the database!"

                ElseIf InStr(1, UCase(strRXD), "UNABLE TO CONNECT TO THE REMOTE SERVER") > 0 Then
                    strEmailMsg = strEmailMsg & strRXD & vbCrLf
                    ErrMsg = "Unable to connect to the remote server!"

                ElseIf strRXD = Chr(0) Then
                    strEmailMsg = strEmailMsg & "Null returned.  Retrying" & vbCrLf
                    ErrMsg = "Null returned."

                ElseIf Right(strRXD, 1) = Chr(0) Then
                    strEmailMsg = strEmailMsg & strRXD & vbCrLf
                    ErrMsg = "Response null terminated."

                ElseIf Right(strRXD, 4) = "null" Then
                    strEmailMsg = strEmailMsg & strRXD & vbCrLf
                    ErrMsg = "null received from server." & vbCrLf & "Try later."
                    Exit Sub

                ElseIf InStr(1, strRXD, "The remote name could not be resolved") > 0 Then
                    strEmailMsg = strEmailMsg & strRXD & vbCrLf
                    ErrMsg = "Unable to connect!"

                ElseIf InStr(1, strRXD, "The operation has timed out") > 0 Then
                    ErrMsg = "The operation has timed out."

                ElseIf InStr(1, strRXD, "refused due to suspicious content") > 0 Then
                    ErrMsg = "Request refused due to suspicious content"
                    Exit Sub

                Else
                    'OK
                    frmMain.sbStatusBar.Items(0).Text = ""
                    ' Any text not matched above counts as success; the status is cleared here and
                    ' then set back to the saved text after the loop.
                    ErrMsg = ""
                    Exit For

                End If

                ' The wait grows by 15 seconds per unsuccessful attempt, 15, 30, 45 and so on, and
                ' also follows the last attempt; intRetrys 0 means no wait.
                If intRetrys > 0 Then
                    intTimeTillRetryEnds += 15
                    frmMain.sbStatusBar.Items(0).Text = "Unable to connect.  Retrying in " & intTimeTillRetryEnds.ToString & " sec..."
                    frmMain.Refresh()
                    ' Polling a Stopwatch with DoEvents and 50 ms sleeps keeps the form repainting
                    ' and taking input while waiting, instead of freezing it.
                    Dim swWait As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew()
                    Do While swWait.Elapsed.TotalSeconds < intTimeTillRetryEnds
                        '  Keep the window responsive until elapsed
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(50)
                    Loop

                End If
            Next i
            ' The counter is 5 here when a full loop ran with intRetrys 4, or when a branch exited
            ' on attempt index 5; that path clears the status bar and appends "Unknown error" to
            ' ErrMsg instead of restoring the saved text.
            If i = 5 Then GoTo errorhandler
            Cursor.Current = Cursors.Default
            frmMain.sbStatusBar.Items(0).Text = strText

        Catch
            ' Exceptions outside the inner Try, such as a malformed URL in WebRequest.Create, land
            ' here with ErrMsg set to the exception text.
            strEmailMsg = strEmailMsg & Err.Description & vbCrLf & "after " & DateDiff(DateInterval.Second, StartTime, Now) & " seconds." & vbCrLf
            ErrMsg = Err.Description
        End Try

        Exit Sub

errorhandler:
        ' FileClose with no arguments closes any files opened with FileOpen.
        FileClose()
        Cursor.Current = Cursors.Default
        frmMain.sbStatusBar.Items(0).Text = ""
        ErrMsg = ErrMsg & vbCrLf & Err.Description & "Unknown error"

    End Sub
    ''' <summary>
    ''' intRetrys is the total number of attempts here, counted from 1, so 0 makes no attempt and
    ''' leaves b and ErrMsg as passed. A successful download of zero bytes is not retried but
    ''' reported as "File not found!".
    ''' </summary>
    Public Sub GetIntBinaryData(ByRef strTXD As String, ByRef b() As Byte, intRetrys As Integer, ByRef ErrMsg As String)
        '---------------------------------------------------------------------------------+
        ' Purpose: Download file data given a url
        ' Passed:  strTXD     - the file's url
        '          intRetrys - how many times to retry if operation fails
        ' Returns: ErrMsg   - Error messsage (if any)
        '---------------------------------------------------------------------------------+

        Dim i As Integer

        If strTXD = "" Then Exit Sub
        If My.Computer.Network.IsAvailable = False Then
            ErrMsg = "No internet connection"
            Exit Sub
        End If

        For i = 1 To intRetrys
            Try
                WC.Headers.Add("User-Agent:Mozilla/5.0 (Windows; U; MSIE 9.0; Windows NT 9.0; en-US)")
                b = WC.DownloadData(strTXD)
                If b.Length = 0 Then
                    ErrMsg = "File not found!"
                Else
                    ErrMsg = ""
                End If
            Catch
                ErrMsg = "Unable to connect!"
                ' An exception moves to the next attempt; any completed download, empty or not,
                ' reaches Exit For.
                Continue For
            End Try
            Exit For
        Next i

    End Sub
    ''' <summary>
    ''' Cancels whatever asynchronous operation WC has in progress and stops the timer so the cancel
    ''' happens once.
    ''' </summary>
    Private Sub Tmr_tick(sender As Object, e As EventArgs)
        WC.CancelAsync()
        tmr.Stop()
    End Sub
    ''' <summary>
    ''' Stops the timer when a file download finishes so its Tick cannot cancel a later transfer.
    ''' </summary>
    Private Sub WC_DownloadFileCompleted(sender As Object, E As EventArgs)
        tmr.Stop()

    End Sub
    ''' <summary>
    ''' Sends an FTP SIZE command for the URI formed by strURI followed by strRmtDir, and the
    ''' server's byte count arrives in lngFileSize. ErrMsg is written only on failure, so it keeps
    ''' its passed value on success.
    ''' </summary>
    Public Sub FtpFileSize(strURI As String, strRmtDir As String, strUserName As String, strPassWord As String, blnKeepAlive As Boolean, strRmtFileName As String, ByRef lngFileSize As Long, intTimeOut As Integer, ByRef ErrMsg As String)
        '*******************************************************************************
        ' Purpose: Get file size
        ' Parms:   strURI = remote IP address
        '          strRmtDir = remote directory path
        '          strRmtFileName = remote filename
        '          lngFileSize = Size in bytes
        ' Returns: nothing
        ' Notes:
        '*******************************************************************************

        Dim reqFTP As System.Net.FtpWebRequest
        reqFTP = CType(System.Net.FtpWebRequest.Create(strURI & strRmtDir), FtpWebRequest)
        ' From here on any error jumps to L0, which returns the exception text in ErrMsg.
        On Error GoTo L0
        reqFTP.Timeout = intTimeOut * 1000

        reqFTP.KeepAlive = blnKeepAlive
        reqFTP.Credentials = New NetworkCredential(strUserName, strPassWord)
        reqFTP.Proxy.Credentials = CredentialCache.DefaultCredentials

        reqFTP.Method = "SIZE"
        Dim Resp As FtpWebResponse = CType(reqFTP.GetResponse(), FtpWebResponse)
        lngFileSize = Resp.ContentLength
        Resp.Close()
        Exit Sub

L0:
        ErrMsg = Err.Description

    End Sub
    ''' <summary>
    ''' Downloads strURI to strLocFileName, either blocking with status messages or asynchronously
    ''' with the progress bar; in async mode it returns once the transfer starts and the end is
    ''' reported only through DnLdCompleted.
    ''' </summary>
    Public Sub FtpDnldFile(strUserName As String, strPassword As String, strURI As String, strDLFolder As String, ByRef strLocFileName As String, blnAsync As Boolean, ByRef ErrMsg As String)
        '*******************************************************************************
        ' Purpose: Download file from FTP
        ' Parms:   strUserName - user id
        '          strPassword - password associated with user id
        '          strURI - remote IP address
        '          strDLFolder - local folder to xfer file to
        '          strLocFileName - local file name
        ' Returns: nothing
        ' Notes:
        '*******************************************************************************

        If strURI = "" Then Exit Sub
        Dim objUri As Uri = New Uri(strURI)

        ' ChDir makes a relative local name land in strDLFolder; if the folder does not exist the
        ' current directory is kept and the file goes there.
        If My.Computer.FileSystem.DirectoryExists(strDLFolder) Then ChDir(strDLFolder)
        strDLFileName = strLocFileName
        WC.Proxy.Credentials = CredentialCache.DefaultCredentials

        Try
            ' A maximum of 100 matches the 0 to 100 range of ProgressPercentage fed in by
            ' DnLdPrgCH.
            frmMain.PB.Maximum = 100
            WC.Headers.Add("User-Agent:Mozilla/5.0 (Windows; U; MSIE 9.0; Windows NT 9.0; en-US)")
            WC.Credentials = New NetworkCredential(strUserName, strPassword)
            If blnAsync = True Then
                ' Removing the handlers before adding them keeps a single subscription each,
                ' however many times this runs on the same WebClient.
                RemoveHandler WC.DownloadProgressChanged, AddressOf DnLdPrgCH
                RemoveHandler WC.DownloadFileCompleted, AddressOf DnLdCompleted
                AddHandler WC.DownloadProgressChanged, AddressOf DnLdPrgCH
                AddHandler WC.DownloadFileCompleted, AddressOf DnLdCompleted
                frmMain.PB.Visible = True
                ' Failures later in an async transfer do not reach this Catch; they end in
                ' DnLdCompleted like a normal finish.
                WC.DownloadFileAsync(objUri, strLocFileName)
            Else
                frmMain.sbStatusBar.Items(0).Text = "Downloading " & strLocFileName
                WC.DownloadFile(objUri, strLocFileName)
                frmMain.sbStatusBar.Items(0).Text = "Downloading complete. "
            End If

        Catch
            ' A fresh WebClient drops the old headers, credentials and handlers, so the next call
            ' starts from a clean instance.
            WC = New System.Net.WebClient
            ErrMsg = "Unable to connect!"
            frmMain.PB.Visible = False
            frmMain.sbStatusBar.Items(0).Text = "Error encountered."
        End Try

    End Sub
    Private Sub DnLdPrgCH(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)
        ' Percent complete from 0 to 100, on the scale set in FtpDnldFile.
        frmMain.PB.Value = e.ProgressPercentage

    End Sub
    ''' <summary>
    ''' Runs when the async download ends, and since the event arguments are not examined it reports
    ''' completion for success, failure and cancellation alike.
    ''' </summary>
    Private Sub DnLdCompleted(ByVal sender As Object, ByVal e As System.EventArgs)
        ' When Download completes
        frmMain.sbStatusBar.Items(0).Text = "Download complete."
        frmMain.PB.Visible = False

    End Sub
    ''' <summary>
    ''' Uploads the local file with the STOR method to strRmtAddress through the shared WebClient
    ''' and decodes the server's reply bytes as ASCII into strResponse, which is left unchanged on
    ''' failure. The status bar is cleared afterwards in both outcomes.
    ''' </summary>
    Public Sub FtpUpldFile(strUserName As String, strPassword As String, ByRef strRmtAddress As String, ByRef strLocFileName As String, ByRef strResponse As String, ByRef ErrMsg As String)
        '*******************************************************************************
        ' Purpose: Upload file to FTP
        ' Parms:   strUserName - user id
        '          strPassword - password associated with user id
        '          strRmtAddress - remote address to upload to
        '          strLocFileName - local file name
        ' Returns: ErrMsg, strResponse
        ' Notes:
        '*******************************************************************************

        Dim arrResponse() As Byte

        frmMain.sbStatusBar.Items(0).Text = "Uploading data ..."
        WC.Credentials = New NetworkCredential(strUserName, strPassword)
        WC.Proxy.Credentials = CredentialCache.DefaultCredentials

        Try
            arrResponse = WC.UploadFile(strRmtAddress, "STOR", strLocFileName)
            ErrMsg = ""
            strResponse = Text.Encoding.ASCII.GetString(arrResponse)

        Catch
            ErrMsg = Err.Description & vbCrLf & "Unable to connect!"
        End Try
        frmMain.sbStatusBar.Items(0).Text = ""

    End Sub

    ''' <summary>
    ''' Fetches strRmtAddress/strLocFileName and writes it to strLocFileName, so one name serves
    ''' both ends; a relative name resolves against the current directory, which FtpDnldFile may
    ''' have changed with ChDir. FileMode.Create overwrites any existing file.
    ''' </summary>
    Public Sub FtpDownLoadFile(strUserName As String, strPassword As String, ByRef strRmtAddress As String, ByRef strLocFileName As String, ByRef ErrMsg As String)
        '*******************************************************************************
        ' Purpose: Download file from ftp
        ' Parms:   strUserName - user nmme oracle
        '          strPassword - password associated with user id
        '          strRmtAddress - remot address of file to download
        '          strLocFileName - local file name 
        ' Returns: ErrMsg, strResponse
        ' Notes: 
        '*******************************************************************************

        Dim strAddress As String = strRmtAddress & "/" & strLocFileName
        Dim reqFTP As System.Net.FtpWebRequest
        Dim buffer(2047) As Byte

        reqFTP = CType(System.Net.FtpWebRequest.Create(strAddress), FtpWebRequest)
        ErrMsg = ""
        ' gblTimeOut is in seconds; the FTP request timeout is in milliseconds.
        reqFTP.Timeout = gblTimeOut * 1000
        reqFTP.Credentials = New NetworkCredential(strUserName, strPassword)
        reqFTP.KeepAlive = False
        reqFTP.UseBinary = True
        reqFTP.Method = "RETR"
        Try
            Using resp As FtpWebResponse = CType(reqFTP.GetResponse(), FtpWebResponse)
                Using responseStream As Stream = resp.GetResponseStream()
                    Using fs As New FileStream(strLocFileName, FileMode.Create)
                        Dim readCount As Integer = 0
                        ' Copies in chunks of up to 2048 bytes until Read returns 0; the final
                        ' zero-length write changes nothing.
                        Do
                            readCount = responseStream.Read(buffer, 0, buffer.Length)
                            fs.Write(buffer, 0, readCount)
                        Loop While readCount <> 0
                        responseStream.Close()
                        fs.Flush()
                        fs.Close()
                    End Using
                    responseStream.Close()
                End Using
                resp.Close()

            End Using

        Catch ex As Exception
            ErrMsg = Err.Description
        End Try

    End Sub
    ''' <summary>
    ''' NLST returns bare names, one per line, and the trimmed names come back in arrLines in server
    ''' order.
    ''' </summary>
    Public Sub FtpGetFileList(strUserName As String, strPassword As String, ByRef strRmtAddress As String, ByRef arrLines() As String, ByRef ErrMsg As String)
        '*******************************************************************************
        ' Purpose: Get file names
        ' Parms:   strRmtAddress - remote directory address
        ' Returns: arrLines - Names of files
        ' Notes:
        '*******************************************************************************

        ErrMsg = ""
        Dim strLine As String = ""
        Dim reqFTP As System.Net.FtpWebRequest
        Dim strURI As String = strRmtAddress
        reqFTP = CType(System.Net.FtpWebRequest.Create(strURI), FtpWebRequest)
        reqFTP.Timeout = gblTimeOut * 1000

        reqFTP.Credentials = New NetworkCredential(strUserName, strPassword)
        reqFTP.KeepAlive = False
        reqFTP.UseBinary = True
        ' (Dir command won't return sizes)
        reqFTP.Method = "NLST"

        Try
            Dim listResp As FtpWebResponse = CType(reqFTP.GetResponse(), FtpWebResponse)
            Dim listReader As New StreamReader(listResp.GetResponseStream)
            Dim arr As New List(Of String)
            ' strLine starts empty, so the first pass only reads; each later pass adds the line
            ' read before unless it is empty, "." or "..". Text up to the first slash is dropped,
            ' so "pub/data.txt" becomes "data.txt", "a/b/c" becomes "b/c", and a name without a
            ' slash stays whole.
            While strLine IsNot Nothing
                If strLine <> "" And strLine <> "." And strLine <> ".." Then
                    arr.Add(strLine)
                End If
                strLine = listReader.ReadLine()
                strLine = Mid(strLine, InStr(strLine, "/") + 1)
            End While
            arrLines = arr.ToArray
            listReader.Close()
            listResp.Close()
        Catch ex As Exception
            ErrMsg = Err.Description
        End Try

    End Sub
    ''' <summary>
    ''' Sends DELE for strRmtAddress/strFileName and returns the server's status text in strStatus,
    ''' which is left unchanged on failure.
    ''' </summary>
    Public Sub FtpDeleteFiles(strUserName As String, strPassword As String, ByRef strRmtAddress As String, ByRef strFileName As String, ByRef strStatus As String, ByRef ErrMsg As String)
        '*******************************************************************************
        ' Purpose: Delete remote file
        ' Parms:   strFileName - file to delete 
        ' Returns: strStatus
        ' Notes:
        '*******************************************************************************

        Dim strAddress As String = strRmtAddress & "/" & strFileName
        Dim reqFTP As System.Net.FtpWebRequest
        reqFTP = CType(System.Net.FtpWebRequest.Create(strAddress), FtpWebRequest)
        ErrMsg = ""
        reqFTP.Timeout = gblTimeOut * 1000

        reqFTP.Credentials = New NetworkCredential(strUserName, strPassword)
        reqFTP.KeepAlive = False
        reqFTP.UseBinary = True
        reqFTP.Method = "DELE"

        Try
            Dim listResp As FtpWebResponse = CType(reqFTP.GetResponse(), FtpWebResponse)

            strStatus = listResp.StatusDescription
            listResp.Close()

        Catch ex As Exception
            ErrMsg = Err.Description
        End Try

    End Sub
    ''' <summary>
    ''' Fetches the photo listing page for a PID with one retry and pulls names out of its links:
    ''' the page is split on "&amp;filename=", and each piece not starting with "&lt;" gives the
    ''' text before its first double quote. "&amp;filename=P1.jpg""&gt;" yields "P1.jpg". Only a
    ''' name equal to the one just before it is skipped, so repeats that are not adjacent are kept.
    ''' </summary>
    Public Sub GetWebPagePhotoList(strPid As String, ByRef arrPhotoNames() As String, intTimeOut As Integer, ByRef ErrMsg As String)
        '*******************************************************************************
        ' Purpose: Get list of station photo names
        ' Parms:   strPid - NGS marker PID (5 digit code)
        '          arrPhotoNames() - list of photo names for above station
        ' Returns: arrPhotoNames() - array of photo names
        ' Notes:
        '*******************************************************************************

        Dim i As Integer
        Dim j As Integer
        Dim strPrevName As String = ""
        Dim strName As String = ""
        Dim arrPhotos() As String
        Dim strText As String = ""
        Dim strTXD As String = BaseUrl & "/cgi-bin/get_image.prl?" & "PROCESSING=list" & "&PID=" & strPid

        ' With no photos found the array keeps a single empty element rather than being empty.
        ReDim arrPhotoNames(0)
        GetIntData(strTXD, strText, gblTimeOut, 1, ErrMsg)
        If ErrMsg <> "" Then Exit Sub
        ' Line breaks are removed so a name cannot be split across lines before the page is cut on
        ' the link marker.
        strText = Replace(strText, vbCr, "")
        strText = Replace(strText, vbLf, "")

        arrPhotos = Split(strText, "&filename=")

        For i = LBound(arrPhotos) To UBound(arrPhotos)
            If Left(arrPhotos(i), 1) <> "<" Then
                strName = Left(arrPhotos(i), InStr(arrPhotos(i), Chr(34)) - 1) 'chr(34) is double-quote mark
                If strName <> strPrevName Then
                    ReDim Preserve arrPhotoNames(j)
                    arrPhotoNames(j) = strName
                    strPrevName = strName
                    j += 1

                End If
            End If
        Next i

        If ErrMsg <> "" Then GoTo errorhandler
        Exit Sub

errorhandler:

    End Sub
    ''' <summary>
    ''' Wraps one PID in a one-element array for GetIntPhotoListForAll, then takes the fifth
    ''' "|"-separated field of each returned record as a photo name, keeping the same order and
    ''' index as the records.
    ''' </summary>
    Public Sub GetIntPhotoListForOne(strPid As String, ByRef arrPhotoNames() As String, intTimeOut As Integer, ByRef ErrMsg As String)
        '-----------------------------------------------------------------------------------------------------------------
        ' Purpose: Get photos for one station
        ' Inputs: strPid - Mark's NGS 5 digit code
        '         arrPhotoNames() - array of photo names
        '         intTimeOut - how many sec to wait for data to be sent
        ' Returns: arrPhotoNames() - array of photo names
        '          ErrMsg - error responses from NGS
        ' Notes: 
        '-----------------------------------------------------------------------------------------------------------------

        Dim arrPidNames(0) As String
        Dim arrPhotoData(0) As String
        Dim arrItems() As String
        Dim i As Integer
        Dim blnChangPB As Boolean = True

        ReDim arrPhotoNames(0)
        arrPidNames(0) = strPid
        GetIntPhotoListForAll(arrPidNames, arrPhotoData, intTimeOut, ErrMsg, blnChangPB, False)
        For i = LBound(arrPhotoData) To UBound(arrPhotoData)
            arrItems = Split(arrPhotoData(i), "|")
            ReDim Preserve arrPhotoNames(i)
            arrPhotoNames(i) = arrItems(4)
        Next i
        If ErrMsg <> "" Then GoTo errorhandler
        Exit Sub

errorhandler:

    End Sub

End Module
