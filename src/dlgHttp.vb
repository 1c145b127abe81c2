''' <summary>
''' Dialog form that downloads strURL into the local file strHttpFile and shows progress on a bar
''' and two labels while it copies; both fields must be set before StartHttpDownload is called. The
''' method shows the form and opens the request with a timeout read from saved settings. It then
''' streams the body to the file in chunks of up to 1000 bytes, closes the form and returns True. On
''' any exception it closes whichever streams exist, logs and shows the error, closes the form and
''' returns False.
''' </summary>
Public Class dlgHttp
    Public strHttpFile As String
    Public strURL As String
    Public Function StartHttpDownload() As Boolean
        Dim objStream As System.IO.Stream = Nothing
        Dim intBytesRead As Integer
        Dim objFileStream As System.IO.FileStream = Nothing
        Dim objWebRequest As System.Net.HttpWebRequest
        Dim hwrResponse As System.Net.HttpWebResponse = Nothing
        ' Read buffer of 1000 bytes (indices 0 to 999), matching the count passed to Read below.
        Dim bteContent(999) As Byte

        Show()

        Try
            pbrPercent.Value = 0

            objWebRequest = CType(System.Net.WebRequest.Create(strURL), System.Net.HttpWebRequest)
            'Timeout as specified by user (converted from seconds to milliseconds)
            objWebRequest.Timeout = CInt(Val(GetSetting(My.Application.Info.Title, "Settings", "Timeout", "60")) * 1000)
            'But don't let it be less than 60 seconds
            If objWebRequest.Timeout < 60000 Then objWebRequest.Timeout = 60000
            objWebRequest.UserAgent = "Mozilla/5.0 (Windows; U; MSIE 9.0; Windows NT 9.0; en-US)"
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
            objWebRequest.Proxy.Credentials = System.Net.CredentialCache.DefaultCredentials

            Label2.Text = "Establishing connection..."

            hwrResponse = CType(objWebRequest.GetResponse, System.Net.HttpWebResponse)

            WriteToLog(gblArrLogFName(2), "Downloading " & strHttpFile & "...")

            Me.Refresh()

            objFileStream = New System.IO.FileStream(strHttpFile, System.IO.FileMode.Create)
            objStream = objWebRequest.GetResponse().GetResponseStream()

            ' When the server sends no length (ContentLength is -1), the bar keeps its existing
            ' Maximum, and the clamp below holds it there.
            If hwrResponse.ContentLength > 0 Then pbrPercent.Maximum = CInt(hwrResponse.ContentLength)

            Do
                ' Read returns 0 only at the end of the stream; that pass writes nothing and ends
                ' the loop.
                intBytesRead = objStream.Read(bteContent, 0, 1000)
                objFileStream.Write(bteContent, 0, intBytesRead)

                ' Clamps the bar so Value never passes Maximum, which ProgressBar rejects with an
                ' exception; for example, Maximum 2500, Value 2000 and 1000 bytes read sets Value
                ' to 2500.
                If pbrPercent.Value + intBytesRead <= pbrPercent.Maximum Then
                    pbrPercent.Value += intBytesRead
                Else
                    pbrPercent.Value = pbrPercent.Maximum
                End If

                ' Byte counts are shown in kilobytes, rounded by CInt; for example, 51200 of
                ' 102400 bytes reads "50kb of 100kb".
                Label2.Text = CInt(pbrPercent.Value / 1024) & "kb of " & CInt(hwrResponse.ContentLength / 1024) & "kb"

                Me.Refresh()
                ' Keeps the window painting and responsive while this synchronous loop runs on the
                ' UI thread.
                Application.DoEvents()
            Loop Until intBytesRead = 0

            pbrPercent.Value = pbrPercent.Maximum
            objStream.Close()
            objFileStream.Close()

            Label1.Text = "Download complete."
            WriteToLog("log.txt", "Downloaded " & strHttpFile & "...")
            Me.Close()
            Return True

        Catch ex As Exception
            WriteToLog("log.txt", "ERROR " & Err.Description & ", " & Err.Number)
            ' Each stream is closed only if it was created before the failure.
            If objStream IsNot Nothing Then objStream.Close()
            If objFileStream IsNot Nothing Then objFileStream.Close()
            If hwrResponse IsNot Nothing Then hwrResponse.Close()
            MsgBox(Err.Description)
            Me.Close()
            Return False
        End Try
    End Function
End Class
