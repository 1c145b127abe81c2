' Turns an array of fixed-width text records into output files that share one base name: a KML
' document, a GPX file, an _SA text file and a -Pids text list. CreateGEFiles sorts the records
' and takes their bounds from GetLatLonPar to set the GPX metadata and the KML view. It then
' writes KML placemarks into folders, whose grouping depends on the KML file name, followed by GPX
' waypoints and SA points, in that order. Every field is pulled out by character position with
' Mid, so each helper relies on the records keeping one column layout. The three output files are
' open together, and an exception closes them and is rethrown.
Imports VB = Microsoft.VisualBasic

Partial Module modGoogle
    ''' <summary>
    ''' arrPidList is ByRef and is sorted in place, so the caller sees the new order. With
    ''' blnOverwrite False, an existing KML is extended instead of replaced. ErrMsg is cleared on
    ''' entry and then handed to each helper, so it holds whatever the last of them left in it.
    ''' </summary>
    Public Sub CreateGEFiles(ByRef arrPidList() As String, strDirName As String, ByRef KMLFile As String, ByRef ErrMsg As String, _
                             Optional blnOverwrite As Boolean = True)
        Dim i As Integer
        Dim GPXFNum As Short, GPXPID As Short, SAPID As Short
        Dim arrColor(5) As String
        Dim t As Date, ut As Date
        Dim arrCh(0) As String
        Dim strKMLTemp As String
        Dim ptFN As String, gpxFN As String, saFN As String
        Dim KMLFNum As Short

        strKMLTemp = ""
        ErrMsg = ""
        ' The 78 matches the first character of the field that later names each placemark and
        ' waypoint. The sort runs before anything is written, so all four outputs follow the
        ' sorted order.
        Call SortStringList(arrPidList, 78)
        ' The other file names come from replacing the extension of KMLFile, so "x.kml" gives
        ' "x-Pids.txt", "x.gpx" and "x_SA.txt".
        ptFN = IO.Path.ChangeExtension(KMLFile, Nothing) & "-Pids.txt" : gpxFN = IO.Path.ChangeExtension(KMLFile, ".gpx") : saFN = IO.Path.ChangeExtension(KMLFile, Nothing) & "_SA.txt"
        KMLFNum = VB.FreeFile()
        Try
        ' True truncates the KML through Output mode. False keeps the earlier contents: the
        ' closing Document and kml tags are removed from strKMLTemp before the file is reopened
        ' for Append, and this method writes both tags again at its end.
        If blnOverwrite = True Then
            FileOpen(KMLFNum, KMLFile, OpenMode.Output)
        Else
            Call FTS(KMLFile, strKMLTemp, ErrMsg)
            strKMLTemp = Replace(strKMLTemp, "</Document>", "")
            strKMLTemp = Replace(strKMLTemp, "</kml>", "")
            Call STF(KMLFile, strKMLTemp, ErrMsg)
            FileOpen(KMLFNum, KMLFile, OpenMode.Append)
        End If

        ' This handle is the GPX file, and KMLFNum is the KML file.
        GPXFNum = VB.FreeFile() : FileOpen(GPXFNum, gpxFN, OpenMode.Output)
        SAPID = VB.FreeFile()
        ' Maximum is UBound + 1 and the loops set Value to an index no larger than UBound, so
        ' Value stays in range; for example, 10 records give Maximum 10 and values 0 to 9.
        frmMain.PB.Maximum = UBound(arrPidList) + 1 : frmMain.PB.Value = 0 : frmMain.PB.Visible = True
        frmMain.sbStatusBar.Items(0).Text = "Creating GE files"

        FileOpen(SAPID, saFN, OpenMode.Output)

        ' The GPX header and metadata go in before any waypoint, and the metadata needs the bounds
        ' computed on the next lines.
        Call GPXHeader(GPXFNum)

        ' Only the UTC value is used, for the GPX metadata.
        t = Now : ut = t.ToUniversalTime
        Dim MaxXPos As Double, MinXPos As Double, MaxYPos As Double, MinYPos As Double
        Call GetLatLonPar(arrPidList, MinXPos, MaxXPos, MinYPos, MaxYPos)
        Call GPXMetadata(GPXFNum, ut, MinXPos, MaxXPos, MinYPos, MaxYPos)

        Dim ViewLat As Double, ViewLon As Double
        ' The view centre is the midpoint of each range, with the Y midpoint negated. Y bounds of
        ' 100 and 110 give ViewLon -105, while 190 and 200 give -195, which the next line wraps to
        ' 165. Only values below -180 are wrapped.
        ViewLat = (MinXPos + MaxXPos) / 2# : ViewLon = -(MinYPos + MaxYPos) / 2#
        If ViewLon < -180 Then ViewLon = ViewLon + 360

        ' LOF is the file length, so the header goes in whenever the KML is empty. That is always
        ' the case after Output mode truncates it, and in Append mode only when the existing file
        ' had no content, which avoids a second header.
        If LOF(KMLFNum) = 0 Then
            Call GoogleHdr(KMLFNum, "0.7")
        End If

        ' A single record (UBound 0) gets a fixed fourth argument of 100 at its own position.
        ' Otherwise, a Y span above 100 switches to a fixed wide view, and a smaller spread uses
        ' the larger span times 111006. For example, spans of 0.5 in Y and 0.2 in X give 0.5 ×
        ' 111006 = 55503.
        If UBound(arrPidList) = 0 Then
            Call GoogleLookAt(KMLFNum, ViewLat, ViewLon, 100, 0, 0)
        Else
            If MaxYPos - MinYPos > 100 Then
                Call GoogleLookAt(KMLFNum, 38.5, -99.25, 4602700, 0, 0)
            Else
                If Math.Abs(MaxYPos - MinYPos) > Math.Abs(MaxXPos - MinXPos) Then
                    Call GoogleLookAt(KMLFNum, ViewLat, ViewLon, Math.Abs(MaxYPos - MinYPos) * 111006.0#, 0, 0)
                Else
                    Call GoogleLookAt(KMLFNum, ViewLat, ViewLon, Math.Abs(MaxXPos - MinXPos) * 111006.0#, 0, 0)
                End If
            End If
        End If

        ' The KML file name chooses the folder layout. A name containing _ObsGravity gives one
        ' folder, _AllPts or E_Lat- gives five folders keyed on character 76, and any other name
        ' gives four folders keyed on characters 26 and 28.
        If InStr(KMLFile, "_ObsGravity") > 0 Then
            PrintLine(CInt(KMLFNum), "  <Folder>")
            PrintLine(CInt(KMLFNum), "    <name>Observed Gravity</name>")
            For i = LBound(arrPidList) To UBound(arrPidList)
                ' Empty records and records that are only a carriage return are skipped.
                If arrPidList(i) <> "" And arrPidList(i) <> vbCr Then
                    ' Only records with 7 at character 26 go into this folder. Unlike the other
                    ' branches, this one passes the ten characters starting at 166 rather than at
                    ' 186.
                    If Mid(arrPidList(i), 26, 1) <> "." And Mid(arrPidList(i), 26, 1) = "7" And arrPidList(i) <> "" Then
                        Call GooglePlacePt(KMLFNum, Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 7, 6), Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 42, 1), _
                            Trim(Mid(arrPidList(i), 43, 12)), Mid(arrPidList(i), 56, 1), Trim(Mid(arrPidList(i), 57, 13)), Mid(arrPidList(i), 166, 10), Mid(arrPidList(i), 26, 1), _
                            Mid(arrPidList(i), 28, 1), "", "Web", Mid(arrPidList(i), 7, 6), arrColor, Trim(Mid(arrPidList(i), 129, 2)), Trim(Mid(arrPidList(i), 132, 2)), _
                            Trim(Mid(arrPidList(i), 135, 50)), Mid(arrPidList(i), 71, 1), Mid(arrPidList(i), 76, 1), "", strDirName, Mid(arrPidList(i), 197, 6), ErrMsg)
                        frmMain.PB.Value = i
                    End If
                End If
            Next i
            PrintLine(CInt(KMLFNum), "  </Folder>")
        ElseIf InStr(KMLFile, "_AllPts") > 0 Or InStr(KMLFile, "E_Lat-") > 0 Then
            PrintLine(CInt(KMLFNum), "  <Folder>")
            PrintLine(CInt(KMLFNum), "    <name>Set/Good</name>")
            ' Each folder makes a full pass over the array and keeps the records whose character
            ' 76 matches its letters, so this branch reads the array five times. A record with any
            ' other character at 76 appears in no folder.
            For i = LBound(arrPidList) To UBound(arrPidList)
                If Mid(arrPidList(i), 76, 1) = "S" Or Mid(arrPidList(i), 76, 1) = "G" Or Mid(arrPidList(i), 76, 1) = " " Then
                    ' Here the constant 5 and an empty string take the places that other branches
                    ' fill from characters 26 and 28, and the value from character 197 is passed
                    ' as empty.
                    Call GooglePlacePt(KMLFNum, Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 7, 6), Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 42, 1), _
                            Trim(Mid(arrPidList(i), 43, 12)), Mid(arrPidList(i), 56, 1), Trim(Mid(arrPidList(i), 57, 13)), Mid(arrPidList(i), 186, 10), "5", _
                            "", "", "Web", Mid(arrPidList(i), 7, 6), arrColor, Trim(Mid(arrPidList(i), 129, 2)), Trim(Mid(arrPidList(i), 132, 2)), Trim(Mid(arrPidList(i), 135, 30)), _
                            Mid(arrPidList(i), 71, 1), Mid(arrPidList(i), 76, 1), "", strDirName, "", ErrMsg)
                    frmMain.PB.Value = i
                End If
            Next i
            PrintLine(CInt(KMLFNum), "  </Folder>")
            PrintLine(CInt(KMLFNum), "  <Folder>")
            PrintLine(CInt(KMLFNum), "    <name>Poor</name>")
            For i = LBound(arrPidList) To UBound(arrPidList)
                If Mid(arrPidList(i), 76, 1) = "P" Then
                    Call GooglePlacePt(KMLFNum, Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 7, 6), Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 42, 1), _
                            Trim(Mid(arrPidList(i), 43, 12)), Mid(arrPidList(i), 56, 1), Trim(Mid(arrPidList(i), 57, 13)), Mid(arrPidList(i), 186, 10), "5", _
                            "", "", "Web", Mid(arrPidList(i), 7, 6), arrColor, Trim(Mid(arrPidList(i), 129, 2)), Trim(Mid(arrPidList(i), 132, 2)), Trim(Mid(arrPidList(i), 135, 30)), _
                            Mid(arrPidList(i), 71, 1), Mid(arrPidList(i), 76, 1), "", strDirName, "", ErrMsg)
                    frmMain.PB.Value = i
                End If
            Next i
            PrintLine(CInt(KMLFNum), "  </Folder>")
            PrintLine(CInt(KMLFNum), "  <Folder>")
            PrintLine(CInt(KMLFNum), "    <name>Not Recovered</name>")
            For i = LBound(arrPidList) To UBound(arrPidList)
                If Mid(arrPidList(i), 76, 1) = "N" Then
                    Call GooglePlacePt(KMLFNum, Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 7, 6), Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 42, 1), _
                            Trim(Mid(arrPidList(i), 43, 12)), Mid(arrPidList(i), 56, 1), Trim(Mid(arrPidList(i), 57, 13)), Mid(arrPidList(i), 186, 10), "5", _
                            "", "", "Web", Mid(arrPidList(i), 7, 6), arrColor, Trim(Mid(arrPidList(i), 129, 2)), Trim(Mid(arrPidList(i), 132, 2)), Trim(Mid(arrPidList(i), 135, 30)), _
                            Mid(arrPidList(i), 71, 1), Mid(arrPidList(i), 76, 1), "", strDirName, "", ErrMsg)
                    frmMain.PB.Value = i
                End If
            Next i
            PrintLine(CInt(KMLFNum), "  </Folder>")
            PrintLine(CInt(KMLFNum), "  <Folder>")
            PrintLine(CInt(KMLFNum), "    <name>Other/Blank</name>")
            For i = LBound(arrPidList) To UBound(arrPidList)
                If Mid(arrPidList(i), 76, 1) = "O" Then
                    Call GooglePlacePt(KMLFNum, Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 7, 6), Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 42, 1), _
                            Trim(Mid(arrPidList(i), 43, 12)), Mid(arrPidList(i), 56, 1), Trim(Mid(arrPidList(i), 57, 13)), Mid(arrPidList(i), 186, 10), "5", _
                            "", "", "Web", Mid(arrPidList(i), 7, 6), arrColor, Trim(Mid(arrPidList(i), 129, 2)), Trim(Mid(arrPidList(i), 132, 2)), Trim(Mid(arrPidList(i), 135, 30)), _
                            Mid(arrPidList(i), 71, 1), Mid(arrPidList(i), 76, 1), "", strDirName, "", ErrMsg)
                    frmMain.PB.Value = i
                End If
            Next i
            PrintLine(CInt(KMLFNum), "  </Folder>")
            PrintLine(CInt(KMLFNum), "  <Folder>")
            PrintLine(CInt(KMLFNum), "    <name>Destroyed/Presumed Destroyed</name>")
            For i = LBound(arrPidList) To UBound(arrPidList)
                ' Both Z and X go into this last folder.
                If Mid(arrPidList(i), 76, 1) = "Z" Or Mid(arrPidList(i), 76, 1) = "X" Then
                    Call GooglePlacePt(KMLFNum, Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 7, 6), Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 42, 1), _
                            Trim(Mid(arrPidList(i), 43, 12)), Mid(arrPidList(i), 56, 1), Trim(Mid(arrPidList(i), 57, 13)), Mid(arrPidList(i), 186, 10), "5", _
                            "", "", "Web", Mid(arrPidList(i), 7, 6), arrColor, Trim(Mid(arrPidList(i), 129, 2)), Trim(Mid(arrPidList(i), 132, 2)), Trim(Mid(arrPidList(i), 135, 30)), _
                            Mid(arrPidList(i), 71, 1), Mid(arrPidList(i), 76, 1), "", strDirName, "", ErrMsg)
                    frmMain.PB.Value = i
                End If
            Next i
            PrintLine(CInt(KMLFNum), "  </Folder>")
        Else
            PrintLine(CInt(KMLFNum), "  <Folder>")
            PrintLine(CInt(KMLFNum), "    <name>GPS</name>")
            For i = LBound(arrPidList) To UBound(arrPidList)
                ' The empty-string check matters because Mid of an empty record returns an empty
                ' string. Such a record would fail the 0 test here but would pass every inequality
                ' test in the Horizontal loop.
                If arrPidList(i) <> "" Then
                    If Mid(arrPidList(i), 26, 1) = "0" Then
                        Call GooglePlacePt(KMLFNum, Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 7, 6), Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 42, 1), _
                            Trim(Mid(arrPidList(i), 43, 12)), Mid(arrPidList(i), 56, 1), Trim(Mid(arrPidList(i), 57, 13)), Mid(arrPidList(i), 186, 10), Mid(arrPidList(i), 26, 1), _
                            Mid(arrPidList(i), 28, 1), "", "Web", Mid(arrPidList(i), 7, 6), arrColor, Trim(Mid(arrPidList(i), 129, 2)), Trim(Mid(arrPidList(i), 132, 2)), _
                            Trim(Mid(arrPidList(i), 135, 50)), Mid(arrPidList(i), 71, 1), Mid(arrPidList(i), 76, 1), "", strDirName, Mid(arrPidList(i), 197, 6), ErrMsg)
                        frmMain.PB.Value = i
                    End If
                End If
            Next i
            PrintLine(CInt(KMLFNum), "  </Folder>")
            PrintLine(CInt(KMLFNum), "  <Folder>")
            PrintLine(CInt(KMLFNum), "    <name>Horizontal</name>")
            For i = LBound(arrPidList) To UBound(arrPidList)
                If arrPidList(i) <> "" Then
                    ' Records whose character 26 is anything other than ., 7 or 0 land here. The
                    ' test is independent of the Vertical one, so one record can be placed in both
                    ' folders.
                    If Mid(arrPidList(i), 26, 1) <> "." And Mid(arrPidList(i), 26, 1) <> "7" And Mid(arrPidList(i), 26, 1) <> "0" Then
                        Call GooglePlacePt(KMLFNum, Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 7, 6), Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 42, 1), _
                            Trim(Mid(arrPidList(i), 43, 12)), Mid(arrPidList(i), 56, 1), Trim(Mid(arrPidList(i), 57, 13)), Mid(arrPidList(i), 186, 10), Mid(arrPidList(i), 26, 1), _
                            Mid(arrPidList(i), 28, 1), "", "Web", Mid(arrPidList(i), 7, 6), arrColor, Trim(Mid(arrPidList(i), 129, 2)), Trim(Mid(arrPidList(i), 132, 2)), _
                            Trim(Mid(arrPidList(i), 135, 50)), Mid(arrPidList(i), 71, 1), Mid(arrPidList(i), 76, 1), "", strDirName, Mid(arrPidList(i), 197, 6), ErrMsg)
                        frmMain.PB.Value = i
                    End If
                End If
            Next i
            PrintLine(CInt(KMLFNum), "  </Folder>")
            PrintLine(CInt(KMLFNum), "  <Folder>")
            PrintLine(CInt(KMLFNum), "    <name>Vertical</name>")
            For i = LBound(arrPidList) To UBound(arrPidList)
                If arrPidList(i) <> "" And arrPidList(i) <> vbCr Then
                    ' Character 28 decides this folder. The value at character 26 is not passed,
                    ' and an empty string takes its place.
                    If Mid(arrPidList(i), 28, 1) <> "." And Mid(arrPidList(i), 28, 1) <> " " Then
                        Call GooglePlacePt(KMLFNum, Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 7, 6), Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 42, 1), _
                            Trim(Mid(arrPidList(i), 43, 12)), Mid(arrPidList(i), 56, 1), Trim(Mid(arrPidList(i), 57, 13)), Mid(arrPidList(i), 186, 10), "", _
                            Mid(arrPidList(i), 28, 1), "", "Web", Mid(arrPidList(i), 7, 6), arrColor, Trim(Mid(arrPidList(i), 129, 2)), Trim(Mid(arrPidList(i), 132, 2)), _
                            Trim(Mid(arrPidList(i), 135, 50)), Mid(arrPidList(i), 71, 1), Mid(arrPidList(i), 76, 1), "", strDirName, Mid(arrPidList(i), 197, 6), ErrMsg)
                    End If
                    ' Unlike the GPS and Horizontal loops, progress is updated for every non-empty
                    ' record, whether or not it was written.
                    frmMain.PB.Value = i
                End If
            Next

            PrintLine(CInt(KMLFNum), "  </Folder>")
            PrintLine(CInt(KMLFNum), "  <Folder>")
            PrintLine(CInt(KMLFNum), "    <name>Other</name>")
            For i = LBound(arrPidList) To UBound(arrPidList)
                If arrPidList(i) <> "" And arrPidList(i) <> vbCr Then
                    ' Only records with . at both characters 26 and 28 go here, so they can't also
                    ' appear under GPS, Horizontal or Vertical.
                    If Mid(arrPidList(i), 26, 1) = "." And Mid(arrPidList(i), 28, 1) = "." Then
                        Call GooglePlacePt(KMLFNum, Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 7, 6), Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 42, 1), _
                            Trim(Mid(arrPidList(i), 43, 12)), Mid(arrPidList(i), 56, 1), Trim(Mid(arrPidList(i), 57, 13)), Mid(arrPidList(i), 186, 10), "", _
                            Mid(arrPidList(i), 28, 1), "", "Web", Mid(arrPidList(i), 7, 6), arrColor, Trim(Mid(arrPidList(i), 129, 2)), Trim(Mid(arrPidList(i), 132, 2)), _
                            Trim(Mid(arrPidList(i), 135, 50)), Mid(arrPidList(i), 71, 1), Mid(arrPidList(i), 76, 1), "", strDirName, Mid(arrPidList(i), 197, 6), ErrMsg)
                    End If
                    frmMain.PB.Value = i
                End If
            Next i
            PrintLine(CInt(KMLFNum), "  </Folder>")
        End If

        ' The legend, when requested, goes after the last folder and before the closing tags.
        If blnPlotLegend = True Then Call InsertLegend(KMLFNum)

        ' Both loops skip records whose field at 78 begins with TBM. They differ only in the
        ' argument after the empty string: the trimmed field at 78 when blnPlotGPXDesig is True,
        ' otherwise the six characters starting at 7.
        If blnPlotGPXDesig = True Then
            For i = LBound(arrPidList) To UBound(arrPidList)
                If Mid(arrPidList(i), 78, 3) <> "TBM" Then
                    Call GPXWaypoint(GPXFNum, Mid(arrPidList(i), 42, 1), Trim(Mid(arrPidList(i), 43, 12)), Mid(arrPidList(i), 56, 1), Trim(Mid(arrPidList(i), 57, 13)), _
                         "", Trim(Mid(arrPidList(i), 78, 50)), Trim(Mid(arrPidList(i), 78, 50)), Trim(Mid(arrPidList(i), 78, 50)), "0", Mid(arrPidList(i), 28, 1))
                End If
            Next i
        Else
            For i = LBound(arrPidList) To UBound(arrPidList)
                If Mid(arrPidList(i), 78, 3) <> "TBM" Then
                    Call GPXWaypoint(GPXFNum, Mid(arrPidList(i), 42, 1), Trim(Mid(arrPidList(i), 43, 12)), Mid(arrPidList(i), 56, 1), Trim(Mid(arrPidList(i), 57, 13)), _
                         "", Mid(arrPidList(i), 7, 6), Trim(Mid(arrPidList(i), 78, 50)), Trim(Mid(arrPidList(i), 78, 50)), "0", Mid(arrPidList(i), 28, 1))
                End If
            Next i
        End If

        ' Every record except TBM ones goes to the SA file, regardless of which KML folder, if
        ' any, received it.
        For i = LBound(arrPidList) To UBound(arrPidList)
            If Mid(arrPidList(i), 78, 3) <> "TBM" Then
                Call SAPlacePoint(SAPID, Mid(arrPidList(i), 7, 6), Trim(Mid(arrPidList(i), 78, 50)), Mid(arrPidList(i), 26, 1), Mid(arrPidList(i), 28, 1), _
                    Trim(Mid(arrPidList(i), 43, 12)), Trim(Mid(arrPidList(i), 57, 13)), Mid(arrPidList(i), 42, 1), Mid(arrPidList(i), 56, 1), _
                    Mid(arrPidList(i), 76, 1), Mid(arrPidList(i), 129, 2), True)
            End If
        Next i

        ' These are the closing tags that a later call with blnOverwrite False strips before
        ' appending.
        PrintLine(CInt(KMLFNum), "</Document>")
        PrintLine(CInt(KMLFNum), "</kml>")
        PrintLine(GPXFNum, "</gpx>")
        FileClose(KMLFNum, GPXFNum, SAPID)
        Catch
            ' GPXFNum and SAPID stay 0 until FreeFile assigns them, so these checks skip handles
            ' that were never taken. The exception is then rethrown, so the steps after End Try
            ' run only when writing succeeded.
            FileClose(KMLFNum)
            If GPXFNum <> 0 Then FileClose(GPXFNum)
            If SAPID <> 0 Then FileClose(SAPID)
            Throw
        End Try
        ' arrCh, declared with one element, is handed to RemBlanksInArray together with the sorted
        ' list, and is then passed with the -Pids path to ATF.
        Call RemBlanksInArray(arrPidList, arrCh, ErrMsg)

        Call ATF(ptFN, arrCh, "DOS", ErrMsg, 0)
        ' The progress bar and status text set up at the start are reset only here.
        frmMain.PB.Visible = False : frmMain.sbStatusBar.Items(0).Text = ""
    End Sub

End Module
