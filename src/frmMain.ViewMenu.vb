' Builds a Google Earth view of the open project and handles the View menu items that open project
' files in a viewer. mnuAViewProj first writes Dsdata.htm next to the project file, with one named
' anchor per valid point. Points come from the random-access description file when DesFile is set,
' or from the point range LowPt to HighPt otherwise, and the latitude range is tracked along the
' way. It then writes a .kml file with a centred view, a placemark per valid point and red lines
' for the pairs in Connection.tmp, deletes Dsdata.htm and starts Google Earth. Everything relies
' on shared state set elsewhere: the radian arrays LaR and LoR, Des, Pid, arrOrder and the
' file-name globals.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A LaR value of 0 marks an unused point, so every loop here skips it. Any failure jumps to
    ''' ErrorHandler, which closes all open files and logs the message.
    ''' </summary>
    Private Sub mnuAViewProj_Click(sender As System.Object, e As System.EventArgs) Handles mnuAViewProj.Click
        Dim ErrCode As Integer
        Dim ctr As Integer
        Dim Msg As String = ""
        Dim GEFile As Integer
        Dim DsdataFile As Integer
        Dim strFileType As String = ""
        Dim Lat As Double
        Dim Lng As Double
        ' HighLat starts at 90 and only ever moves down, and LowLat starts at 0 and only ever
        ' moves up. After the loop HighLat holds the smallest latitude and LowLat the largest:
        ' points at 38.5 and 39.0 leave HighLat 38.5 and LowLat 39.0.
        Dim HighLat As Double = 90
        Dim LowLat As Double = 0
        Dim SSN As String = ""
        Dim FileLength As Integer
        Dim EndOfFile As Integer
        Dim DirPath As String = ""
        Dim TmpLat As String = ""
        Dim TmpLng As String = ""
        Dim AddPt(6) As String
        Dim MinLat As Double
        Dim MinLng As Double
        Dim MaxLat As Double
        Dim MaxLng As Double
        Dim Lat1 As Integer
        Dim LL As Integer
        Dim RR As Integer
        Dim ArrCon(0) As String

        On Error GoTo ErrorHandler
        If Trim(DesFile) <> "" Then                 'An observation file is open, plot the cross reference points.
            Refresh()
            DirPath = Path.GetDirectoryName(DesFile)
            ' Records have the fixed length Len(Desc), so FileGet can fetch record
            ' RecordNumber(ctr) directly without reading the ones before it.
            GEFile = FreeFile()
            FileLength = Len(Desc)
            EndOfFile = FileLen(DesFile) / FileLength
            FileOpen(GEFile, DesFile, OpenMode.Random, OpenAccess.ReadWrite, OpenShare.Shared, FileLength)
            DsdataFile = FreeFile()
            FileOpen(DsdataFile, DirPath & "\Dsdata.htm", OpenMode.Output, OpenAccess.Write, OpenShare.Shared, -1)
            Call DataSheetHdr(DsdataFile, Msg)
            ' DataSheetHdr reports problems through Msg instead of raising an error, so the check
            ' must follow the call.
            If Msg <> "" Then GoTo ErrorHandler
            PrintLine(DsdataFile, "<body>")
            ' The loop below indexes LaR up to HighSSN, so the arrays are grown first. Preserve
            ' keeps the coordinates already loaded.
            If UBound(LaR) < HighSSN Then
                ReDim Preserve LaR(HighSSN), LoR(HighSSN)
            End If
            For ctr = LowSSN To HighSSN
                If LaR(ctr) <> 0 Then           '0 => not a valid point.
                    FileGet(GEFile, Desc, RecordNumber(ctr))
                    SSN = "--" & Fmt(Desc.SSNum, "0000")
                    SSN = Fmt3(SSN, 6)
                    ' Points whose formatted number comes back as a null character get no anchor
                    ' and do not count toward the latitude range.
                    If SSN <> vbNullChar Then
                        PrintLine(DsdataFile, "<a name=" & Chr(34) & SSN & Chr(34) & "></a>")
                        PrintLine(DsdataFile, "<pre>")
                        If Msg <> "" Then GoTo ErrorHandler
                        PrintLine(DsdataFile, "</pre>")
                        Lat = RadToDeg(LaR(ctr))
                        If Lat < HighLat Then HighLat = Lat
                        If Lat > LowLat Then LowLat = Lat
                    End If
                End If
            Next
            PrintLine(DsdataFile, "</body>")
            PrintLine(DsdataFile, "</html>")
            FileClose(GEFile, DsdataFile)
        Else                                        'Don't have a des file.  Try bbk file.
            If BbkObsFile = "" Then
                Msg = "No HGZ file open!"
                GoTo ErrorHandler
            Else
                sbStatusBar.Items(0).Text = "Creating data file..."
                Refresh()
                DirPath = Path.GetDirectoryName(BbkObsFile)
                DsdataFile = FreeFile()
                FileOpen(DsdataFile, DirPath & "\Dsdata.htm", OpenMode.Output, OpenAccess.Write, OpenShare.Shared, -1)
                Call DataSheetHdr(DsdataFile, Msg)
                PrintLine(DsdataFile, "<body>")
                ' Without a description file, the loop counter itself supplies the four-digit
                ' anchor number, e.g. point 12 gives "--0012".
                For ctr = LowPt To HighPt
                    If LaR(ctr) <> 0 Then           '0 => not a valid point.
                        SSN = "--" & Fmt(ctr, "0000")
                        PrintLine(DsdataFile, "<a name=" & Chr(34) & SSN & Chr(34) & "></a>")
                        PrintLine(DsdataFile, "<pre>")
                        Lat = RadToDeg(LaR(ctr))
                        If Lat < HighLat Then HighLat = Lat
                        If Lat > LowLat Then LowLat = Lat
                        PrintLine(DsdataFile, "</pre>")
                    End If
                Next
                PrintLine(DsdataFile, "</body>")
                PrintLine(DsdataFile, "</html>")
                FileClose(DsdataFile)
            End If
        End If

        'Now write the data to the Google Earth file.
        sbStatusBar.Items(0).Text = "Creating .kml file..."
        Refresh()
        ' Drops the last four characters of BbkObsFile (or of DesFile when no bbk file is set), so a
        ' three-letter extension is swapped, e.g. proj.bbk becomes proj.kml.
        If BbkObsFile <> "" Then
            KmlFile = Strings.Left(BbkObsFile, Len(BbkObsFile) - 4) & ".kml"
        Else
            KmlFile = Strings.Left(DesFile, Len(DesFile) - 4) & ".kml"
        End If
        GEFile = FreeFile()
        FileOpen(GEFile, KmlFile, OpenMode.Output, OpenAccess.Write, OpenShare.Shared, -1)
        Call GoogleHdr(GEFile, "0.7")
        ' The view is centred on point LowPt, so no LookAt is written when LowPt is 0.
        If LowPt <> 0 Then                  'Center and zoom.
            Lat = RadToDeg(LaR(LowPt))
            Lng = RadToDeg(LoR(LowPt))
            ' Converts the stored longitude for the KML. Values above 180 become 360 minus the
            ' value, and the rest are negated: 282 gives 78, and 77 gives -77.
            If Lng > 180 Then Lng = 360 - Lng Else Lng = -Lng
            Dim Dist As Double = 5000
            ' The view distance grows with the latitude span. With HighLat 38.5 and LowLat 39.0
            ' the span is 0.5, giving a Zoom of 55503. The unused Dist is not passed on.
            Dim Zoom As Double = (LowLat - HighLat) * 111006
            Dim Tilt As Double = 0
            Dim Azimuth As Double = 0
            Call GoogleLookAt(GEFile, Lat, Lng, Zoom, Tilt, Azimuth)
        End If
        sbStatusBar.Items(0).Text = "Coding marks..."
        Refresh()
        For ctr = LowPt To HighPt
            If LaR(ctr) <> 0 Then               'Valid point.
                Lat = RadToDeg(LaR(ctr))
                Lng = RadToDeg(LoR(ctr))
                If Lng > 180 Then Lng = 360 - Lng Else Lng = -Lng
                ' The DMS text for both coordinates goes to GooglePlacePt together with fixed "N"
                ' and "W" hemisphere letters.
                Call RadToDMS(LaR(ctr), TmpLat, 4, 2, False, True)
                Call RadToDMS(LoR(ctr), TmpLng, 4, 2, False, True)
                ' With a description file, each placemark gets "--" plus its four-digit number and
                ' the "Both" mode. Otherwise it gets an empty number and the "Web" mode.
                If DesFile <> "" Then       'Use available descriptions.
                    SSN = "--" & Format(ctr, "0000")
                    Call GooglePlacePt(GEFile, Des(ctr), Pid(ctr), Des(ctr), "N", TmpLat, "W", TmpLng, "", "", arrOrder(ctr), "", "Both", SSN, AddPt, "", "", "", "", "", "", DirPath, "", Msg)
                Else                        'Create descriptions.
                    Call GooglePlacePt(GEFile, Des(ctr), Pid(ctr), Des(ctr), "N", TmpLat, "W", TmpLng, "", "", arrOrder(ctr), "", "Web", "", AddPt, "", "", "", "", "", "", DirPath, "", Msg)
                End If
            End If
        Next

        'Draw a line between adjacent marks that share a pid.
        sbStatusBar.Items(0).Text = "Coding connections..."
        Refresh()
        ' When no connection file exists yet, ReadBbkObs is asked to build it from the abstract
        ' file. ErrCode 3 means there were no connection records, which stops the run before any
        ' lines are drawn.
        If Not File.Exists(gblAppDataFolder & "Connection.tmp") Then
            If File.Exists(AbsFile) Then
                Call ReadBbkObs(ErrCode, False)     'Get those from *41* and *42* records.
            End If
            If ErrCode = 3 Then
                Msg = "No *41* or *42* records found!"
                GoTo ErrorHandler
            End If
        Else
            ' An empty connection file is deleted, so the check that follows skips line drawing
            ' altogether.
            If FileLen(gblAppDataFolder & "Connection.tmp") = 0 Then
                Kill(gblAppDataFolder & "Connection.tmp")
            End If
        End If
        If File.Exists(gblAppDataFolder & "Connection.tmp") Then
            Call FTA(gblAppDataFolder & "Connection.tmp", ArrCon, strFileType, Msg, False)
            If Msg <> "" Then GoTo ErrorHandler
            ' Each entry holds two four-digit point numbers, at characters 1-4 and 6-9.
            ' "0012-0034" gets " F" appended. An entry whose first number is not lower is passed
            ' through ReversePath and gets "B" appended.
            For LL = LBound(ArrCon) To UBound(ArrCon)
                If Val(Strings.Left(ArrCon(LL), 4)) < Val(Mid(ArrCon(LL), 6, 4)) Then
                    ArrCon(LL) = ArrCon(LL) & " F"                  'Append an "F" for forward.
                Else
                    ArrCon(LL) = ReversePath(ArrCon(LL))            'Reverse the string.
                    ArrCon(LL) = ArrCon(LL) & "B"                   'Append "B" for backward.
                End If
            Next
            ' Sorting places entries with the same first nine characters next to each other, which
            ' the duplicate check below depends on.
            Call SortStringList(ArrCon, 1)                          'Alpha sort.

            For LL = LBound(ArrCon) To UBound(ArrCon)
                ' Lat1 and RR are point numbers, not latitudes. They index LaR and LoR to get the
                ' two ends of the line.
                Lat1 = Val(Strings.Left(ArrCon(LL), 4))
                RR = Val(Mid(ArrCon(LL), 6, 4))
                MinLat = RadToDeg(LaR(Lat1))
                MinLng = RadToDeg(LoR(Lat1))
                If MinLng > 180 Then MinLng = 360 - MinLng Else MinLng = -MinLng
                MaxLat = RadToDeg(LaR(RR))
                MaxLng = RadToDeg(LoR(RR))
                If MaxLng > 180 Then MaxLng = 360 - MaxLng Else MaxLng = -MaxLng
                ' The last entry has no successor to compare with and is always drawn as a single
                ' line.
                If LL + 1 <= UBound(ArrCon) Then

                    'Eliminate double plots.
                    If Strings.Left(ArrCon(LL), 9) = Strings.Left(ArrCon(LL + 1), 9) Then
                        ' When the next entry names the same pair, one line is drawn with the
                        ' DblRedLin style instead of two RedLin lines.
                        Call GooglePlotLine(GEFile, Format(Lat1, "0000") & "-" & Format(RR, "0000"), MinLat, MinLng, MaxLat, MaxLng, "DblRedLin", Msg, False)
                        ' Advancing LL here, together with the For loop's own step, skips the
                        ' matching entry.
                        LL = LL + 1
                    Else
                        Call GooglePlotLine(GEFile, Format(Lat1, "0000") & "-" & Format(RR, "0000"), MinLat, MinLng, MaxLat, MaxLng, "RedLin", Msg, False)
                    End If
                Else
                    Call GooglePlotLine(GEFile, Format(Lat1, "0000") & "-" & Format(RR, "0000"), MinLat, MinLng, MaxLat, MaxLng, "RedLin", Msg, False)
                End If
            Next
        End If

        'Close the file.
        Print(GEFile, "</Document>")
        ' Closes the Document and kml elements that GoogleHdr opened.
        Print(GEFile, "</kml>")
        FileClose(GEFile)
        ' DirPath comes from whichever branch ran above, so this removes the Dsdata.htm written
        ' there once the KML is finished.
        Kill(DirPath & "\Dsdata.htm")

        'Finally, open the file.
        sbStatusBar.Items(0).Text = "Calling Google Earth..."
        Refresh()
        Call StartGoogleEarth(KmlFile, Msg)
        sbStatusBar.Items(0).Text = "Done"
        Exit Sub

ErrorHandler:
        ' FileClose with no arguments closes every file opened with FileOpen, including a
        ' half-written KML or Dsdata.htm.
        FileClose()
        MsgBox(Err.Description & vbNewLine & Msg, vbCritical)
        Call SaveErrorInfo(Err.Description, Msg, Name, "mnuAViewProj.Click")
    End Sub

    ''' <summary>
    ''' Each viewer handler passes the same flags to ViewFile and differs only in the file path and
    ''' window title.
    ''' </summary>
    Private Sub mnuViewAbs_Click(sender As System.Object, e As System.EventArgs) Handles mnuViewAbs.Click
        ' Launches the Abstract file viewer.
        Call ViewFile(AbsFile, True, 0, "Abstract", "P", False, False, False)

    End Sub

    ''' <summary>
    ''' Segments and Neighbors are read from temporary files in the application data folder, not
    ''' from a path chosen by the user.
    ''' </summary>
    Private Sub mnuViewSegments_Click(sender As System.Object, e As System.EventArgs) Handles mnuViewSegments.Click
        ' Launches the Segments file viewer.
        Call ViewFile(gblAppDataFolder & "Segments.tmp", True, 0, "Segments", "P", False, False, False)

    End Sub

    Private Sub mnuViewNeighbors_Click(sender As System.Object, e As System.EventArgs) Handles mnuViewNeighbors.Click
        ' Launches the Neighbors file viewer.
        Call ViewFile(gblAppDataFolder & "Neighbors.tmp", True, 0, "Neighbors", "P", False, False, False)

    End Sub

    Private Sub mnuViewNMO_Click(sender As System.Object, e As System.EventArgs) Handles mnuViewNMO.Click
        ' Launches the NMO file viewer.
        Call ViewFile(NmoFile, True, 0, "New Minus Old", "P", False, False, False)

    End Sub

    Private Sub mnuViewRILD_Click(sender As System.Object, e As System.EventArgs) Handles mnuViewRILD.Click
        ' Launches the RI Load File viewer.
        Call ViewFile(RILoadFile, True, 0, "RI Load File", "P", False, False, False)

    End Sub

    Private Sub mnuViewRunList_Click(sender As System.Object, e As System.EventArgs) Handles mnuViewRunList.Click
        ' Launches the Run List viewer
        Call ViewFile(ListFile, True, 0, "Running List", "P", False, False, False)

    End Sub

    Private Sub mnuViewStats_Click(sender As System.Object, e As System.EventArgs) Handles mnuViewStats.Click
        ' Launches the Stats viewer
        Call ViewFile(SttFile, True, 0, "Statistics", "P", False, False, False)

    End Sub

    Private Sub mnuViewBms_Click(sender As System.Object, e As System.EventArgs) Handles mnuViewBms.Click
        ' Launches the Bench mark file viewer.
        Call ViewFile(BmsFile, True, 0, "Bench Marks", "P", False, False, False)

    End Sub

    Private Sub mnuViewBok_Click(sender As System.Object, e As System.EventArgs) Handles mnuViewBok.Click
        ' Launches the Bok viewer.
        Call ViewFile(ComLvlFile, True, 0, "Bok File", "P", False, False, False)

    End Sub

    Private Sub mnuViewErr_Click(sender As System.Object, e As System.EventArgs) Handles mnuViewErr.Click
        ' Launches the Error viewer.
        Dim Dir As String = ""

        On Error GoTo ErrorHandler
        ' GetSetting reads the last BbkDirectory saved under the application title. If that
        ' directory no longer exists, the dialog starts at the root of drive C.
        Dir = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "")
        If Directory.Exists(Dir) Then       'Sets the initial directory to the previously used directory.
            OFD1.InitialDirectory = Dir
        Else
            OFD1.InitialDirectory = "c:\"
        End If
        With OFD1
            .Filter = "*.err|*.err"
            .FileName = ""
            .Title = "Open .hgz File - " & Dir
            .DefaultExt = "err"
            .Multiselect = False
            ' Cancelling the dialog leaves ErrFile unchanged and opens nothing.
            If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        End With
        ' The chosen path is kept in the shared ErrFile before the viewer opens it.
        ErrFile = OFD1.FileName
        Call ViewFile(ErrFile, True, 0, "Errors", "P", False, False, False)

        Exit Sub

ErrorHandler:
        ' Unlike the project view, only the error description is shown, because this handler never
        ' sets a separate message.
        MsgBox(Err.Description)
        Call SaveErrorInfo(Err.Description, "", Name, "mnuViewErr.Click")
    End Sub
End Class
