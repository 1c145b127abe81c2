Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports Newtonsoft.Json
Imports System.Net
Imports System.Text
Imports System.Management 'Needs a reference to "System.Management"

Partial Module modIntData

    ''' <summary>
    ''' The rename request is sent only when IsValidPhotoLoader returns True. Otherwise ErrMsg is
    ''' set and strResult is left as passed in. The photo names are percent-encoded before they go
    ''' into the query string.
    ''' </summary>
    Public Sub RenamePhotoOnServer(ByVal strpid As String, ByVal strOldPhotoName As String, ByVal _
        strNewPhotoName As String, ByRef strResult As String, ByRef ErrMsg As String)
        Dim strCmd As Object
        If IsValidPhotoLoader() = True Then
            strCmd = "https://ngsweb.ngs.noaa.gov/ImageTools/RenameImage?p=" & strpid & "&o=" _
                & Uri.EscapeDataString(strOldPhotoName) & "&n=" & Uri.EscapeDataString(strNewPhotoName) & "&c=YOUR_ACCESS_CODE"
            Call GetIntData(strCmd, strResult, gblTimeOut, 0, ErrMsg)
        Else
            ErrMsg = "You don't have permission to rename a photo!"
        End If
    End Sub
    ''' <summary>
    ''' Only the first history line that passes both tests is used: its first six characters must
    ''' equal strPID and its third "|" field must be "S". Such a line needs at least five fields, or
    ''' the index throws.
    ''' </summary>
    Public Sub GetSetDateCOP(ByVal strPID As String, ByRef arrHistText As String(), _
                    ByRef strDateSet As String, ByRef strSetAgcy As String, ByRef strCOP As String, _
                    ByRef ErrMsg As String)

        Dim strParts As String()
        Dim intctr As Integer
        For intctr = LBound(arrHistText) To UBound(arrHistText)
            If Left(arrHistText(intctr), 6) = strPID Then
                strParts = Strings.Split(arrHistText(intctr), "|")
                If IsNothing(strParts) = False Then
                    If strParts(2) = "S" Then
                        strDateSet = strParts(1)
                        strSetAgcy = strParts(3)
                        strCOP = strParts(4)
                        ErrMsg = ""
                        Return
                    End If
                End If
            End If
        Next intctr
        ' This point is reached only when no line matched, and the date, agency and COP outputs
        ' then keep their incoming values.
        ErrMsg = "Not found"

    End Sub

    Public Sub GetIPAddressData(ByRef IPD As clsIPData, ByRef ErrMsg As String)

        Dim strCmd As String
        Dim strRetPageText As String

        strCmd = "https://get.geojs.io/v1/ip/geo.json"
        strRetPageText = ""
        ErrMsg = ""
        Call GetIntData(strCmd, strRetPageText, 30, 1, ErrMsg)
        If ErrMsg <> "" Then
            Exit Sub
        End If
        ' IPD is replaced only when the request left ErrMsg empty. On error it keeps its prior
        ' value.
        IPD = JsonConvert.DeserializeObject(Of clsIPData)(strRetPageText)

    End Sub

    Public Sub UploadWithCurl(ByVal strType As String, ByVal strFullPath As String, _
            ByRef strResponse As String, ByRef ErrMsg As String)

        Dim strArgs As String
        Dim objCurl As Process

        ' curl is started directly with its arguments, with no command line for a shell to read.
        ' Double quotes are stripped from the type and the path so neither can end its quoted -F
        ' argument early. --fail makes curl exit non-zero when the server rejects the upload.
        strArgs = "--fail -F " & Chr(34) & "upload_type=" & Replace(strType, Chr(34), "") & Chr(34) _
                & " -F upload_file=@" & Chr(34) & Replace(strFullPath, Chr(34), "") _
                & Chr(34) & " https://geodesy.noaa.gov/cgi-bin/dsworld_upload_files.py"

        Try
            ' Waits up to 60000 ms for curl. "Success" is set only when curl ends in time with exit
            ' code 0.
            objCurl = Process.Start(New ProcessStartInfo("curl", strArgs) With {.UseShellExecute = False, .CreateNoWindow = True})
            If Not objCurl.WaitForExit(60000) Then
                objCurl.Kill()
                ErrMsg = "Upload timed out."
                Exit Sub
            End If
            If objCurl.ExitCode <> 0 Then
                ErrMsg = "Upload failed (curl exit code " & objCurl.ExitCode.ToString & ")."
                Exit Sub
            End If
            strResponse = "Success"
        Catch ex As Exception
            ErrMsg = ex.Message
            Exit Sub
        End Try

    End Sub

    Public Sub ChromeWebBrowser(ByVal strNetAddress As String, ByRef ErrMsg As String)
        Try
            ' The browser path is fixed. If chrome.exe is absent, Process.Start throws and the
            ' message is returned in ErrMsg.
            System.Diagnostics.Process.Start("C:\Program Files\Google\Chrome\Application\chrome.exe", strNetAddress)
        Catch ex As Exception
            ErrMsg = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Only the first six characters go into the query, but the whole entry is appended to
    ''' strBadPids with a trailing space. An entry is listed only when GetIntData sets ErrMsg.
    ''' </summary>
    Public Sub FindProblemPid(ByVal arrPidList As String(), _
            ByRef strBadPids As String)

        Dim ErrMsg As String = ""
        Dim intctr As Integer
        Dim strSite As String = ""
        Dim strResults As String = ""

        ErrMsg = ""
        strBadPids = ""

        For intctr = LBound(arrPidList) To UBound(arrPidList)
            strSite = "https://www.ngs.noaa.gov/neighbors41/discreps?PIDS=" & Left(arrPidList(intctr), 6)
            ' ErrMsg is reset on each pass so one failure does not mark every later ID.
            ErrMsg = ""
            Call GetIntData(strSite, strResults, 15, 0, ErrMsg)
            If ErrMsg <> "" Then
                strBadPids = strBadPids & arrPidList(intctr) & " "
            End If
        Next intctr

    End Sub
    Public Sub UploadFileHttp(ByVal strUserName As String, ByVal strPassword As String, _
        ByRef strRmtAddress As String, ByRef strLocFileName As String, ByRef strResponse As String, _
        ByRef ErrMsg As String)
        Dim Response As Byte()

        frmMain.sbStatusBar.Items(0).Text = "Uploading data ..."
        WC.Credentials = New NetworkCredential(strUserName, strPassword)
        WC.Proxy.Credentials = CredentialCache.DefaultCredentials
        Try
            Response = WC.UploadFile(strRmtAddress, "POST", strLocFileName)
            ErrMsg = ""
            ' Encoding.ASCII turns any byte above 127 into "?".
            strResponse = System.Text.Encoding.ASCII.GetString(Response)
        Catch
            ' On failure strResponse keeps its prior value.
            ErrMsg = Err.Description & vbCrLf & "Unable to connect!"
        End Try
        frmMain.sbStatusBar.Items(0).Text = ""

    End Sub

    Private Sub UploadFileCallback2(ByVal sender As Object, ByVal e As UploadFileCompletedEventArgs)
        ' This decodes as UTF-8, not ASCII as UploadFileHttp does.
        frmMain.sbStatusBar.Items(0).Text = System.Text.Encoding.UTF8.GetString(e.Result)

    End Sub


End Module
