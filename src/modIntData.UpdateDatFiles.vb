' Downloads reference lists from the NGS service at BaseUrl through GetIntData and rewrites the
' local support files Contrib.dat, Country.dat, inst.dat and rods.dat under SupportFilePath. It
' also converts one NAD27 position to NAD83(2011) through the NCAT JSON API and pulls datasheets
' for a PID list in batches. Each file update follows the same order: show status on frmMain,
' fetch, stop if ErrMsg is set, reject a reply with too few lines, send the old file to the
' recycle bin, then write the new file through a FreeFile handle. Results and errors return
' through the ByRef strResult and ErrMsg strings.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Convert
Imports System.IO
Imports Newtonsoft.Json

Partial Module modIntData



    ''' <summary>
    ''' Rewrites Contrib.dat from the agency list, keeping each line that is not an HTML tag.
    ''' </summary>
    Public Sub UpdateContribDatFile(ByRef strResult As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)

        'get "Contributes" list from NGS
        Dim arrHtml() As String
        Dim strResults1 As String = ""
        Dim intFNum As Short
        Dim strFname As String = ""
        Dim intRecNum As Short, intAgencys As Short
        Dim strLine As String = ""

        strResult = ""
        ErrMsg = ""

        frmMain.sbStatusBar.Items(0).Text = "Contacting NGS IDB..."

        ' A non-empty ErrMsg after this call is the only failure signal checked, and it leaves
        ' Contrib.dat untouched.
        GetIntData(BaseUrl & "/cgi-bin/get_contrib.prl", strResults1, intTimeOut, 3, ErrMsg)

        If ErrMsg <> "" Then
            Exit Sub
        End If

        strFname = SupportFilePath & "Contrib.dat"
        arrHtml = Split(strResults1, vbLf, , vbBinaryCompare)

        ' UBound below 4100 means fewer than 4101 lines, so a truncated or error page is rejected
        ' before the existing file is deleted.
        If UBound(arrHtml) < 4100 Then
            ErrMsg = "Problem getting data from the NGS IDB." & vbNewLine & "Please try again later."
            Exit Sub
        End If


        ' The old file goes to the recycle bin rather than being overwritten, so it can still be
        ' restored by hand if the new list is bad.
        If File.Exists(strFname) Then
            frmMain.sbStatusBar.Items(0).Text = "Moving old to recycle bin"
            FileIO.FileSystem.DeleteFile(strFname, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)

        End If

        'Rewrite the file:
        frmMain.sbStatusBar.Items(0).Text = "Creating file"

        intFNum = FreeFile()
        FileOpen(intFNum, strFname, OpenMode.Output, OpenAccess.Default)

        ' Each line is written unchanged, because strLine is reloaded from arrHtml before
        ' PrintLine; only lines whose first character is "<" are dropped.
        For intRecNum = LBound(arrHtml) To UBound(arrHtml)

            strLine = arrHtml(intRecNum)
            If InStr(1, strLine, "(", vbBinaryCompare) > 0 Then
                If InStr(8, strLine, "(", vbBinaryCompare) > 0 Then strLine = RTrim(Left(strLine, InStr(8, strLine, "(", vbBinaryCompare) - 1))
            End If

            If Left(strLine, 1) <> "<" Then
                strLine = arrHtml(intRecNum)
                PrintLine(intFNum, strLine)
                ' intAgencys counts written lines, including blank ones, and is reported in
                ' strResult; Str adds a leading space before the number.
                intAgencys = intAgencys + 1

            End If

        Next intRecNum

        FileClose(intFNum)
        frmMain.sbStatusBar.Items(0).Text = ""

        strResult = "Update complete!" & vbNewLine & Str(intAgencys) & " Agencies found."

    End Sub

    ''' <summary>
    ''' Rewrites Country.dat from the country list, keeping each line that is not an HTML tag.
    ''' </summary>
    Public Sub UpdateCountryDatFile(ByRef strResult As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim strResults1 As String = ""

        Dim arrHtml() As String
        strResult = ""
        ErrMsg = ""

        frmMain.sbStatusBar.Items(0).Text = "Getting Country data..."

        GetIntData(BaseUrl & "/cgi-bin/get_country.prl", strResults1, intTimeOut, 3, ErrMsg)

        frmMain.sbStatusBar.Items(0).Text = ""

        If ErrMsg <> "" Then
            Exit Sub
        End If

        ' Upper-casing the whole reply also upper-cases the tags, which does not affect the later
        ' test for a leading "<".
        strResults1 = UCase(strResults1)
        ' A reply that holds only markup and line feeds counts as empty, e.g. a page with just
        ' tags returns "No data returned!" before anything is deleted.
        If Replace(RemoveHtmlCodes(strResults1), vbLf, "") = "" Then
            ErrMsg = "No data returned!"
            Exit Sub
        End If

        arrHtml = Split(strResults1, vbLf, , vbBinaryCompare)
        ' As for Contrib.dat, a short reply exits before the old file is deleted.
        If UBound(arrHtml) < 3600 Then
            ErrMsg = "Problem getting data from the NGS IDB." & vbNewLine & "Please try again later."
            Exit Sub
        End If

        If File.Exists(SupportFilePath & "Country.dat") Then
            FileIO.FileSystem.DeleteFile(SupportFilePath & "Country.dat", FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)

        End If

        'Rewrite the file:
        arrHtml = Split(strResults1, vbLf, , vbBinaryCompare)

        Dim intFNum As Short = FreeFile()
        FileOpen(intFNum, SupportFilePath & "Country.dat", OpenMode.Output, OpenAccess.Default)

        ' Lines are kept verbatim except those starting with "<"; unlike the Contrib update, no
        ' count is reported.
        For RecNum As Short = LBound(arrHtml) To UBound(arrHtml)
            If Left(arrHtml(RecNum), 1) <> "<" Then
                PrintLine(intFNum, arrHtml(RecNum))
            End If
        Next RecNum

        FileClose(intFNum)

        strResult = "Update of country.dat file complete!"

    End Sub

    ''' <summary>
    ''' blnOptical selects the longer ecode list; the other list is a subset of it.
    ''' </summary>
    Public Sub UpdateInstDat(ByVal blnOptical As Boolean, ByRef strResult As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim strResults1 As String = ""
        Dim strData As String = ""
        Dim arrHtml(), arrHtml1(), arrFC(), arrRefractionC(), arrTheodel() As String
        Dim res As Integer
        Dim intFNum As Integer
        Dim intRecNum, intRodNum As Integer

        strResult = ""
        ErrMsg = ""
        If blnOptical Then
            strData = BaseUrl & "/get_rilist/rilist?ecode=211+216+217+219+231+232+233+234+235+236+237+238+239+240+241+242+243+244+245+246+253+800+843+845+853"
        Else
            strData = BaseUrl & "/get_rilist/rilist?ecode=238+242+243+244+245+246+800+843+845+853"
        End If
        frmMain.sbStatusBar.Items(0).Text = "Getting instrument data..."

        GetIntData(strData, strResults1, intTimeOut, 3, ErrMsg)

        frmMain.sbStatusBar.Items(0).Text = ""

        If ErrMsg <> "" Then Exit Sub
        ' CRLF is tried first because splitting a CRLF reply on LF alone would leave a trailing CR
        ' on every line.
        If InStr(strResults1, vbNewLine) > 0 Then
            arrHtml = Split(strResults1, vbNewLine)
        ElseIf InStr(strResults1, vbLf) > 0 Then
            arrHtml = Split(strResults1, vbLf)
        Else
            ErrMsg = "No data returned!"
            Exit Sub
        End If

        ' Fewer than 101 lines is treated as a failed download and the old inst.dat is kept.
        If UBound(arrHtml) < 100 Then
            ErrMsg = "Problem getting instrument data from NGS." & vbNewLine & "Please try again later."
            Exit Sub
        End If

        If File.Exists(SupportFilePath & "inst.dat") Then
            FileIO.FileSystem.DeleteFile(SupportFilePath & "inst.dat", FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        End If

        'Rewrite the file:
        intFNum = FreeFile()
        ' The header line must stay first because the reader of this file skips line one.
        FileOpen(intFNum, SupportFilePath & "inst.dat", OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        ' GetInstData skips the first line as the header.
        PrintLine(intFNum, "INST.DAT  LEVEL INSTRUMENTS  CODE SERIAL  MAKE            MODEL       OWNER               CALDATE STADIA")

        ' Scanning starts at index 6, so the first six lines of the reply are never examined.
        For res = 6 To UBound(arrHtml)
            ' Only table rows whose first cell starts with 2 or 8 become records.
            If Left(arrHtml(res), 9) = "<tr><td>2" Or Left(arrHtml(res), 9) = "<tr><td>8" Then
                arrHtml(res) = Replace(arrHtml(res), "</td>", "")
                arrHtml(res) = Replace(arrHtml(res), "</tr>", "")
                ' After the closing tags are removed, splitting on "<td>" leaves "<tr>" at index
                ' 0, so cell n of the row is at index n.
                arrHtml1 = Split(arrHtml(res), "<td>")

                If InStr(arrHtml(res), "<br>") = 0 Then
                    intRecNum += 1
                    ' Record numbers step by ten with six digits: the third record written starts
                    ' "000030*20*" followed by cell 1.
                    Print(intFNum, Format(intRecNum * 10, "000000") & "*20*" & arrHtml1(1))
                    Print(intFNum, Trim(arrHtml1(2)), TAB(22), Trim(arrHtml1(3)))

                    ' blank at position 30 is precision

                    Print(intFNum, TAB(38), Trim(arrHtml1(4)))
                    Print(intFNum, TAB(50), Trim(arrHtml1(15)))
                    Print(intFNum, TAB(70), Replace(arrHtml1(16), "/", ""))
                    PrintLine(intFNum, Fmt(arrHtml1(17), "000"))
                Else
                    ' Splitting up the multiple lines
                    arrFC = Split(arrHtml1(15), "<br>")
                    arrRefractionC = Split(arrHtml1(16), "<br>")
                    arrTheodel = Split(arrHtml1(17), "<br>")

                    ' A row whose cells hold "<br>" yields one output line per part of cell 15,
                    ' repeating cells 1 to 4; cells 16 and 17 are indexed the same way, so they
                    ' must split into at least as many parts as cell 15.
                    For intRodNum = LBound(arrFC) To UBound(arrFC)
                        intRecNum += 1
                        Print(intFNum, Format(intRecNum * 10, "000000") & "*20*" & arrHtml1(1))
                        Print(intFNum, Trim(arrHtml1(2)), TAB(22), Trim(arrHtml1(3)))

                        ' blank at position 30 is precision
                        Print(intFNum, TAB(38), Trim(arrHtml1(4)))

                        Print(intFNum, TAB(50), Trim(arrFC(intRodNum)))
                        Print(intFNum, TAB(70), Replace(arrRefractionC(intRodNum), "/", ""))
                        PrintLine(intFNum, Fmt(arrTheodel(intRodNum), "000"))
                    Next intRodNum
                End If
            End If
        Next res

        FileClose(intFNum)

        strResult = "Update of inst.dat file complete!"

    End Sub

    ''' <summary>
    ''' Writes one fixed-column record per rod row that has a date in cell 7; TAB positions set the
    ''' column each field lands in.
    ''' </summary>
    Public Sub UpdateRodsDat(ByVal blnOptical As Boolean, ByRef strResult As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim strResults1 As String = ""
        Dim strData As String = ""
        Dim arrHtml(), arrHtml1() As String
        Dim i As Integer
        Dim intRecNum As Integer
        Dim strX As String = ""
        Dim dblX As Double
        Dim dtmTemp As DateTime
        Dim intFNum As Integer
        Dim intPos As Short

        strResult = ""
        ErrMsg = ""
        If blnOptical Then
            strData = BaseUrl & "/get_rilist/rilist?ecode=300+311+312+313+314+315+316+317+318+319+320+321+322+323+324+325+340+341+395+396+397+398+399"
        Else
            strData = BaseUrl & "/get_rilist/rilist?ecode=300+395+396+397+398+399"
        End If

        frmMain.sbStatusBar.Items(0).Text = "Getting rod data..."

        GetIntData(strData, strResults1, intTimeOut, 3, ErrMsg)

        frmMain.sbStatusBar.Items(0).Text = ""

        If ErrMsg <> "" Then Exit Sub
        ' Same CRLF-then-LF split as for inst.dat; a reply with neither is reported as empty.
        If InStr(strResults1, vbNewLine) > 0 Then
            arrHtml = Split(strResults1, vbNewLine)
        ElseIf InStr(strResults1, vbLf) > 0 Then
            arrHtml = Split(strResults1, vbLf)
        Else
            ErrMsg = "No data returned!"
            Exit Sub
        End If

        ' Fewer than 501 lines is treated as a failed download and the existing rods.dat is kept.
        If UBound(arrHtml) < 500 Then
            ErrMsg = "Problem getting rod data from NGS." & vbNewLine & "Please try again later."
            Exit Sub
        End If

        If File.Exists(SupportFilePath & "rods.dat") Then
            FileIO.FileSystem.DeleteFile(SupportFilePath & "rods.dat", FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        End If

        'Rewrite the file:
        intFNum = FreeFile()
        FileOpen(intFNum, SupportFilePath & "rods.dat", OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        ' GetRodData skips the first line as the header.
        PrintLine(intFNum, "RODS.DAT  LEVEL RODS  CODE SERIAL  LAB   STDDT CTEMP COE  AEXCESS INDEX OWNER      UNGMAKE            TYPE         FIRST")

        For i = LBound(arrHtml) To UBound(arrHtml)

            ' Only rows whose first cell starts with 3 are rod records; "</tr>" is not stripped
            ' here, so it stays at the end of the last cell.
            If Left(arrHtml(i), 9) = "<tr><td>3" Then
                arrHtml(i) = Replace(arrHtml(i), "</td>", "")

                arrHtml1 = Split(arrHtml(i), "<td>")
                ' Rows with a blank cell 7 are skipped and do not advance the record number.
                If Trim(arrHtml1(7)) <> "" Then

                    ' dtmTemp is taken before any "<br>" trimming, so it holds the first date in
                    ' the cell, e.g. "2015-03-10<br>2020-06-01" gives 2015-03-10 here.
                    dtmTemp = CDate(Left(arrHtml1(7), 10))
                    ' Rod records step by ten directly, so the first is written as "000010*22*".
                    intRecNum = intRecNum + 10

                    ' When cell 7 lists several calibrations, cells 7 to 13 are each cut to the
                    ' text after their last "<br>", so the latest entry is written.
                    If InStr(arrHtml1(7), "<br>") > 0 Then
                        intPos = InStrRev(arrHtml1(7), "<br>")
                        arrHtml1(7) = Mid(arrHtml1(7), intPos + 4)
                        intPos = InStrRev(arrHtml1(8), "<br>")
                        arrHtml1(8) = Mid(arrHtml1(8), intPos + 4)
                        intPos = InStrRev(arrHtml1(9), "<br>")
                        arrHtml1(9) = Mid(arrHtml1(9), intPos + 4)
                        intPos = InStrRev(arrHtml1(10), "<br>")
                        arrHtml1(10) = Mid(arrHtml1(10), intPos + 4)
                        intPos = InStrRev(arrHtml1(11), "<br>")
                        arrHtml1(11) = Mid(arrHtml1(11), intPos + 4)
                        intPos = InStrRev(arrHtml1(12), "<br>")
                        arrHtml1(12) = Mid(arrHtml1(12), intPos + 4)
                        intPos = InStrRev(arrHtml1(13), "<br>")
                        arrHtml1(13) = Mid(arrHtml1(13), intPos + 4)
                    End If

                    Print(intFNum, Format(intRecNum, "000000") & "*22*" & arrHtml1(1))
                    Print(intFNum, Trim(arrHtml1(2)), TAB(22), Trim(arrHtml1(9)))

                    'date of latest calibration
                    Print(intFNum, TAB(28), Mid(arrHtml1(7), 3, 2) & Mid(arrHtml1(7), 6, 2))
                    ' For a cell 7 of "2020-06-01" the previous Print writes "2006" and this one
                    ' writes "01", followed by the fifth character of cell 13.
                    Print(intFNum, Mid(arrHtml1(7), 9, 2) & Mid(arrHtml1(13), 5, 1))
                    Print(intFNum, Left(arrHtml1(13), 4))

                    'scale correction
                    strX = Trim(Left(arrHtml1(12), 8))
                    ' Only a scale correction with magnitude below one is formatted; anything
                    ' larger or non-numeric becomes ".0000".
                    If Math.Abs(Val(strX)) < 1 Then
                        Print(intFNum, TAB(39), Fmt(strX, ".0000"))
                    Else
                        Print(intFNum, TAB(39), ".0000")
                    End If

                    Print(intFNum, TAB(45), Right(arrHtml1(12), 1))


                    'correction sign (+, -)
                    If Trim(arrHtml1(11)) <> "" Then
                        ' Val reads the first eight characters; the sign is written separately at
                        ' column 46 and the magnitude after it, e.g. -0.01234 becomes "-.0123".
                        dblX = Val(Left(arrHtml1(11), 8))

                        If dblX < 0 Then
                            Print(intFNum, TAB(46), "-")
                        Else
                            Print(intFNum, TAB(46), "+")
                        End If

                        'first refraction correction
                        If Math.Abs(dblX) < 1 Then
                            Print(intFNum, Format(Math.Abs(dblX), ".0000"))
                        Else
                            Print(intFNum, ".0000")
                        End If
                    End If

                    ' The second correction uses the same sign-then-magnitude layout, starting at
                    ' column 53.
                    If Trim(arrHtml1(10)) <> "" Then
                        dblX = Val(Left(arrHtml1(10), 8))
                        If dblX < 0 Then
                            Print(intFNum, TAB(53), "-")
                        Else
                            Print(intFNum, TAB(53), "+")
                        End If

                        If Math.Abs(dblX) < 1 Then
                            Print(intFNum, Format(Math.Abs(dblX), ".0000"))
                        Else
                            Print(intFNum, ".0000")
                        End If
                    End If

                    ' The last Print on the line ends with PrintLine, and the record closes with
                    ' the first calibration date as yyMMdd, e.g. 150310.
                    Print(intFNum, TAB(59), arrHtml1(8), TAB(70), arrHtml1(5), TAB(72), arrHtml1(6), TAB(73), arrHtml1(3))

                    'observing method
                    PrintLine(intFNum, TAB(89), arrHtml1(4), TAB(102), Format(dtmTemp, "yyMMdd"))

                End If

            End If
        Next i

        FileClose(intFNum)


        strResult = "Update of rods.dat file complete!"

    End Sub

    ''' <summary>
    ''' Outputs are changed only on success; on an error or empty reply str83LatHDMS and
    ''' str83LonHDMS keep their incoming values.
    ''' </summary>
    Public Sub NCAT2783ForOne(ByVal str27LatHDMS As String, ByVal str27LonHDMS As String, ByRef str83LatHDMS As String, ByRef str83LonHDMS As String, ByRef ErrMsg As String)
        Dim strRet As String = ""
        Dim strNCAT As String = BaseUrl & "/api/ncat/llh?"
        Dim ncat As clsNCAT
        ErrMsg = ""

        ' The coordinate strings are placed in the query as given, without URL encoding.
        strNCAT = strNCAT & "lat=" & str27LatHDMS & "&lon=" & str27LonHDMS
        strNCAT = strNCAT & "&inDatum=NAD27&outDatum=NAD83(2011)"
        GetIntData(strNCAT, strRet, gblTimeOut, 3, ErrMsg)

        If ErrMsg <> "" Or strRet = "" Then
            Exit Sub
        End If

        ' The JSON reply is mapped onto clsNCAT and only its destination latitude and longitude
        ' strings are returned.
        ncat = JsonConvert.DeserializeObject(Of clsNCAT)(strRet)

        str83LatHDMS = ncat.destLatDms
        str83LonHDMS = ncat.destLonDms

    End Sub

    ''' <summary>
    ''' Builds requests of up to 100 PIDs each, appends every batch's reply to DShtData, then
    ''' removes header lines and reads the database version.
    ''' </summary>
    Public Sub GetIntDsdata1(ByRef arrPidList() As String, ByRef DShtData As String, ByRef strDBVersion As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim j, i As Integer

        Dim strResults1 As String = ""
        Dim strData As String = ""
        Dim strPIDs As String = ""
        Dim k As Integer
        ' offSet is the index of the first PID in the current batch and grows by 100 per pass; the
        ' outer loop allows at most 100 passes.
        Dim offSet As Short
        Dim n As Integer

        DShtData = ""

        ' The progress bar runs from 0 to the last index of arrPidList.
        frmMain.PB.Maximum = UBound(arrPidList)
        frmMain.PB.Value = 0
        frmMain.sbStatusBar.Items(0).Text = " Retrieving data..."

        ' Do this for the entire list of PIDs
        For i = 1 To 100

            strData = BaseUrl & "/cgi-bin/ds_pids.prl?"
            strPIDs = ""
            j = 0
            k = 0
            n = 0

            ' this retrieves at most 100 datasheets.
            Do
                ' Empty entries are skipped without using a PID number, so the request stays
                ' numbered PID1, PID2 and so on.
                If arrPidList(k + offSet) <> "" Then
                    j += 1
                    strPIDs = strPIDs & "PID" & j.ToString & "=" & arrPidList(k + offSet) & "&"
                End If
                ' Reaching the last PID removes the trailing "&" and ends the batch with k below
                ' 100, which the check after the download uses to stop the outer loop.
                If k + offSet = UBound(arrPidList) Then
                    strPIDs = Left(strPIDs, Len(strPIDs) - 1)
                    Exit Do
                End If
                k = k + 1
            Loop Until k > 99

            strData = strData & strPIDs

            ' This call passes 1 where the file updates pass 3.
            GetIntData(strData, strResults1, intTimeOut, 1, ErrMsg)

            'Cannoli only separated by newlines - add carriage returns to be safe
            If InStr(strResults1, vbCr) = 0 And InStr(strResults1, vbLf) > 0 Then
                ' Converting lone LFs to CRLF lets the later Split on vbNewLine find every line.
                strResults1 = Replace(strResults1, vbLf, vbNewLine)
            End If

            ' remove the debugging stuff on the top from Cannoli
            n = InStr(strResults1, "PROGRAM = ")
            ' Text before the first "PROGRAM = " is dropped; if it is missing and no error was
            ' reported, the sub exits before the cleanup below runs.
            If n > 0 Then 'gets rid of the debugging shtuff on the top
                strResults1 = Mid(strResults1, n)
            ElseIf ErrMsg = "" Then
                ErrMsg = "No datasheet data returned!" & vbNewLine &
                "Try again later."
                Exit Sub
            End If

            ' copy data to return array
            If ErrMsg = "" Then
                ' Batches are concatenated in request order.
                DShtData = DShtData & strResults1 'add a datasheet to the array
            Else
                ' A download error stops further batches but keeps the earlier ones and still runs
                ' the cleanup.
                Exit For
            End If
            ' A batch that ended at the last PID is the final one, e.g. 250 PIDs finish on the
            ' third pass.
            If k < 100 And k + offSet = UBound(arrPidList) Then Exit For
            offSet = offSet + 100
            ' The bar is only moved while the new position is below its maximum.
            If k + offSet < frmMain.PB.Maximum Then frmMain.PB.Value = k + offSet
            frmMain.sbStatusBar.Items(0).Text = Str(offSet) & " downloaded so far..."
        Next

        ' Each batch carries its own banner lines, so cleanup runs over the joined text.
        Dim arrStr() As String = Split(DShtData, vbNewLine)
        For i = LBound(arrStr) To UBound(arrStr)
            ' Lines are matched on their first eight characters only; matched lines are emptied
            ' rather than removed, so blank lines stay in the output.
            Select Case Left(arrStr(i), 8)
                Case "<html><h", " *** ret", " Elapsed", "Starting", "</pre></"
                    arrStr(i) = ""
                Case "PROGRAM "
                    ' The version starts ten characters after "VERSION", e.g. "VERSION = 1.2"
                    ' gives "1.2"; with several batches the last PROGRAM line wins.
                    strDBVersion = Mid(arrStr(i), InStr(arrStr(i), "VERSION") + 10)
                    arrStr(i) = ""
            End Select
        Next
        DShtData = Join(arrStr, vbNewLine)

        ' Hyperlink removal runs after line cleanup, on the joined text.
        DShtData = RemoveHyperlink(DShtData)

        If Trim(DShtData) = "" Then DShtData = Trim(DShtData)

    End Sub
End Module
