' Renames the jpg photos in a chosen folder to the form PID-name-position-yyyyMMdd plus extension.
' Each part comes from the old file name, from observation records fetched for the PIDs found in
' the names, and from EXIF data or the file time when the name holds no date. The folder is
' confirmed or browsed for, then the PID list, the records in g and the file list are gathered in
' that order, and each step jumps to the error handler if it sets ErrMsg. Each file is then
' parsed, renamed in place and logged to a fixed-width report in the photo folder, which is shown
' at the end. Files that cannot get every part receive a leading "~", and the next run strips it
' and tries them again.
Imports System.IO

Partial Module modWriteDesc
    ''' <summary>
    ''' Failures come back in ErrMsg: the handler at EndSub puts the runtime error text in front of
    ''' whatever message a helper left.
    ''' </summary>
    Public Sub RenPhotoWODes(ByRef ErrMsg As String)
        On Error GoTo EndSub
        Dim TfileNm As Short
        Dim RptIncomp As Boolean
        Dim cc As Integer
        Dim i As Integer
        Dim j As Integer
        Dim l As Integer
        Dim d() As Date
        ' Sentinel meaning no date has been found yet: each file starts at this value, and the
        ' EXIF lookup below runs only when parsing left it unchanged.
        Dim BestDate As Date = CDate("01/01/2004")
        Dim rptFYN As String = ""
        Dim ingObsDtlArr() As String
        Dim dto As String = ""
        Dim ext As String = ""
        Dim msg As Short
        Dim renfl1 As String = ""
        Dim arrPids() As String
        Dim g() As String
        Dim k() As String
        Dim TSplt() As String
        Dim TpathFL() As String
        Dim RenDate As Date
        Dim ft As Integer
        Dim nRen As Short
        Dim noRen As Short
        Dim PhotoName As String = ""
        Dim PhPosNm As String = ""
        Dim TPid As String = ""
        Dim strPhd As String
        Dim strPh1 As String = ""
        Dim FDt As String = ""
        Dim PIDx As String = ""
        Dim strPhNm As String = ""
        Dim strDt As String = ""
        Dim strFNm As String = ""
        ReDim g(0)
        ReDim TSplt(0)
        ReDim k(0)
        ReDim d(0)
        ReDim arrPids(0)
        ReDim TpathFL(0)
        ' The slash is appended first, so an empty setting becomes "\" and the next test has to
        ' treat "\" as empty too.
        If Microsoft.VisualBasic.Right(gblPhotoDir, 1) <> "\" Then
            gblPhotoDir = gblPhotoDir & "\"
        End If
        If Trim(gblPhotoDir) = "" Or Trim(gblPhotoDir) = "\" Then
            msg = MsgBoxResult.No
        Else
            msg = MsgBox(gblPhotoDir & vbNewLine & "Is this the correct photo directory?", vbYesNo, "Rename Photos")
        End If
        ' An empty directory is forced to No so the folder browser
        ' opens.
        If msg = MsgBoxResult.No Then ' No
            ' A chosen folder replaces the global setting; cancelling leaves before any report is
            ' written.
            If frmMain.FBD1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                gblPhotoDir = frmMain.FBD1.SelectedPath.ToString & "\"
            Else
                Exit Sub
            End If
        End If
        Cursor.Current = Cursors.WaitCursor
        renfl1 = "Photo_Ren_WO_des.txt" 'report file name
        'Get all PIDs from Photo names
        Call GetPIDsFromPhotoNames(gblPhotoDir, arrPids, ErrMsg)
        If ErrMsg <> "" Then
            GoTo EndSub
        End If

        'Get obs data for all IDs
        Call GetIDBDataForAllJson(arrPids,
                    g,
                            gblTimeOut,
                            ErrMsg,
                            False)

        ' Each element of g is later split on "|": field 4 is matched against the PID, field 2
        ' gives the name, and field 10 is used to trim four trailing characters from it.
        If ErrMsg <> "" Then GoTo EndSub

        'Check each photo name against the PID/ID and obs dates and rename the photo according to PID-name-PhType-obsdate.
        'If the new name already exists, the position number is raised until the name is free.

        Call GetFileList(gblPhotoDir, "jpg", TpathFL, ft, False, ErrMsg) 'Get all jpg file names in the photo directory and put them in TpathFL.
        ' TpathFL holds names relative to gblPhotoDir, so the code below depends on the current
        ' directory set next.
        If ErrMsg <> "" Then GoTo EndSub

        ' Rename, File.Exists, GetLastWriteTime, GetExif and the report file all receive relative
        ' names, so from here on they resolve inside the photo folder.
        My.Computer.FileSystem.CurrentDirectory = gblPhotoDir

        j = LBound(TpathFL)
        Do While j <= UBound(TpathFL)
            ' d stays index-aligned with TpathFL and is filled before any rename, so the report's
            ' FILE DT column shows each file's original time.
            ReDim Preserve d(j)
            d(j) = FileSystem.FileDateTime(gblPhotoDir & TpathFL(j))
            j = j + 1
        Loop

        j = LBound(TpathFL)
        Do While j <= UBound(TpathFL)
            ' A leading "~" marks a file an earlier run could not rename, and stripping it lets
            ' this run try again. If the stripped name already exists, Rename raises an error and
            ' the whole run ends in the handler.
            If Left(TpathFL(j), 1) = "~" Then
                Rename(TpathFL(j), Mid(TpathFL(j), 2))
                TpathFL(j) = Mid(TpathFL(j), 2)
            End If
            j += 1
        Loop

        TfileNm = FreeFile()
        ' Output mode overwrites the previous report; the TAB columns 58, 114 and 124 must match
        ' those used for each renamed line.
        FileOpen(TfileNm, renfl1, OpenMode.Output)
        PrintLine(TfileNm, "OLD FILENAME", TAB(58), "NEW FILENAME", TAB(114), "FILE DT", TAB(124), "PHOTO DT")
        PrintLine(TfileNm, "")

        For cc = LBound(TpathFL) To UBound(TpathFL)
            ' All per-file state is reset here, because a value left from the previous photo would
            ' otherwise leak into this photo's new name or defeat the default position.
            RenDate = BestDate
            FDt = ""
            strPh1 = ""
            PIDx = ""
            strPhNm = ""
            dto = ""
            strPhd = ""
            PhPosNm = ""
            ext = ""
            TPid = ""
            strDt = ""
            PhotoName = TpathFL(cc)         'Assign this Photo to PhotoName
            TPid = UCase(PhotoName)       'We need the old name below, so we will use TPid for processing.
            ' Scans each six-character window that still has a character after it. The first
            ' window isValidPID accepts gives PIDx, and the character right after it becomes the
            ' split delimiter.
            If Len(TPid) > 6 Then
                For j = 1 To Len(TPid) - 6
                    If isValidPID(Mid(TPid, j, 6)) Then
                        PIDx = Mid(TPid, j, 6)
                        FDt = Mid(TPid, j + 6, 1)
                        Exit For
                    End If
                Next
            End If
            ' Only "-", "_", space or "|" are kept as delimiters; anything else, or no PID at all,
            ' falls back to "-".
            If FDt <> "" Then
                If FDt = "-" OrElse FDt = "_" OrElse FDt = " " OrElse FDt = "|" Then
                Else
                    FDt = "-"
                End If
            Else

                FDt = "-"
            End If
            ' Only the first matching phrase is replaced, turning a described view into the code
            ' the position search recognises, e.g. "LOOKING NORTH" becomes "3N".
            If InStr(TPid, "CLOSE UP") > 0 Then
                TPid = Replace(TPid, "CLOSE UP", "1")
            ElseIf InStr(TPid, "LOOKING DOWN") > 0 Then
                TPid = Replace(TPid, "LOOKING DOWN", "2")
            ElseIf InStr(TPid, "EYE LEVEL") > 0 Then
                TPid = Replace(TPid, "EYE LEVEL", "2")
            ElseIf InStr(TPid, "SETTING") > 0 Then
                TPid = Replace(TPid, "SETTING", "2")
            ElseIf InStr(TPid, "LOOKING NORTH") > 0 Then
                TPid = Replace(TPid, "LOOKING NORTH", "3N")
            ElseIf InStr(TPid, "LOOKING SOUTH") > 0 Then
                TPid = Replace(TPid, "LOOKING SOUTH", "3S")
            ElseIf InStr(TPid, "LOOKING EAST") > 0 Then
                TPid = Replace(TPid, "LOOKING EAST", "3E")
            ElseIf InStr(TPid, "LOOKING WEST") > 0 Then
                TPid = Replace(TPid, "LOOKING WEST", "3W")
            End If
            'Now try to determine best Date
            'First Split by PID/ID - Delim - Date or Descriptor - Delim - Date or Descriptor - Delim ----
            TSplt = Split(TPid, FDt)
            'Names that already follow the naming standard are skipped.
            If isValidPID(Left(TPid, 6)) And Mid(TPid, 7, 1) = "-" And InStrRev(TPid, "-") = Len(TPid) - 12 And
                InStr(1, TPid, "18991230") = 0 And UBound(TSplt) = 3 And InStr(1, TPid, " ") = 0 Then
                ' A name passes the skip test when it splits on "-" into four parts, its last "-"
                ' is twelve characters from the end as in "-20040101.JPG", and it holds no space
                ' and no 18991230. Such files are neither renamed, logged nor counted on the
                ' progress bar.
                PhotoName = ""
                TPid = ""
            Else
                If PhotoName = "" Then Continue For
                ' Any other extension leaves ext empty, and the rename block below is skipped for
                ' that file.
                If UCase(Right(TPid, 4)) = ".JPG" Then
                    ext = ".jpg"
                ElseIf UCase(Right(TPid, 4)) = ".GIF" Then
                    ext = ".gif"
                End If
                TPid = Replace(TPid, "~", "-")
                If Left(TPid, 1) = "-" Then
                    TPid = Mid(TPid, 2)
                End If
                ' TSplt was split before these clean-ups, so they affect only TPid and the
                ' RptIncomp flag, not the parts parsed below. The flag adds "RE-" back in front of
                ' the new name, but only in the branch for positions other than 1 and 2.
                If Left(TPid, 3) = "RE_" Then
                    TPid = "RE-" & Mid(TPid, 4)
                End If

                'Commas are replaced so that they do not disturb the processing below
                TPid = Replace(TPid, ",", "-")

                If Left(TPid, 3) = "RE-" Then
                    RptIncomp = True
                Else
                    RptIncomp = False
                End If

                ' Parts are tested in a fixed order: PID, military date, isValidDate, MMDDYYYY,
                ' six digits, then a dashed date. Parts taken as a PID, a military date or a
                ' six-digit date are blanked so the position search cannot match them. A later
                ' date part overwrites an earlier one in RenDate.
                For j = LBound(TSplt) To UBound(TSplt)
                    If isValidPID(Left(TSplt(j), 6)) Then
                        PIDx = Left(TSplt(j), 6)
                        TSplt(j) = ""
                    Else
                        If IsMilDate(TSplt(j)) Then
                            dto = TSplt(j)
                            RenDate = CnvMilDtToDate(dto)
                            TSplt(j) = ""
                        Else
                            If isValidDate(TSplt(j)) = True Then
                                dto = TSplt(j)
                                ' "18991230" is dropped and leaves RenDate at the sentinel. Other
                                ' dates count only when their leading four digits exceed 1231:
                                ' "20040315" gives 2004 and is converted, while "03152004" gives
                                ' 315 and leaves RenDate unchanged.
                                If dto = "18991230" Then
                                    dto = ""
                                    RenDate = BestDate
                                Else
                                    If Val(Left(dto, 4)) > 1231 Then
                                        RenDate = CnvDt2(dto)
                                    End If
                                End If
                            Else
                                If IsValidDateMMDDYYYY(TSplt(j)) Then
                                    RenDate = CnvDt2(TSplt(j))
                                Else
                                    If Len(TSplt(j)) = 6 And IsNumeric(TSplt(j)) Then
                                        ' A six-digit part whose first two digits are below 20 is
                                        ' read as a two-digit year: "040315" becomes "20040315"
                                        ' before isValidDate and CnvDt2.
                                        If Val(Left(TSplt(j), 2)) < 20 Then
                                            strDt = "20" & TSplt(j)
                                            If isValidDate(strDt) = True Then
                                                dto = strDt
                                                RenDate = CnvDt2(dto)
                                                TSplt(j) = ""
                                            End If
                                        End If
                                    Else
                                        ' With "-" as the delimiter no part can hold a dash, so
                                        ' this branch fires only for names split on "_", space or
                                        ' "|": "2004-03-15" becomes "2004/03/15" for IsDate.
                                        If StringCount(TSplt(j), "-") = 2 Then
                                            'This section is for dates of the format yyyy-MM-dd
                                            strDt = Replace(TSplt(j), "-", "/")
                                            If IsDate(strDt) Then
                                                RenDate = CDate(strDt)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next j
                If RenDate = BestDate Then
                    ' A GetExif failure is cleared so one unreadable photo does not end the run;
                    ' the file's last write time is used instead.
                    Call GetExif(TpathFL(cc), strDt, ErrMsg)
                    If ErrMsg = "" Then
                        k = Split(strDt, vbNewLine)
                        ' Reads the 39th line of the GetExif text from column 31. If that text has
                        ' fewer lines, the file time is used.
                        strDt = ""
                        If UBound(k) >= 38 Then strDt = Trim(Mid(k(38), 31))
                        If IsDate(strDt) Then
                            RenDate = CDate(strDt)
                        Else
                            RenDate = File.GetLastWriteTime(TpathFL(cc))
                        End If
                    Else
                        ErrMsg = ""
                        RenDate = File.GetLastWriteTime(TpathFL(cc))
                    End If
                End If
                ' Parts ending in ".JPG" come from the last piece of the name. The first two
                ' groups stop the search at once, while the others keep scanning, so a later part
                ' can replace their code. For example, "4NE.JPG" loses ".JPG" and becomes "3NE".
                For j = LBound(TSplt) To UBound(TSplt)
                    Select Case TSplt(j)
                        Case "1", "2", "3", "3N", "3NNE", "3NE", "3ENE", "3E", "3ESE", "3SE", "3SSE"
                            PhPosNm = TSplt(j)
                            TSplt(j) = ""
                            Exit For
                        Case "3S", "3SSW", "3SW", "3WSW", "3W", "3WNW", "3NW", "3NNW"
                            PhPosNm = TSplt(j)
                            TSplt(j) = ""
                            Exit For
                        Case "3N.JPG", "3NNE.JPG", "3NE.JPG", "3ENE.JPG", "3E.JPG", "3ESE.JPG",
                    "3SE.JPG", "3SSE.JPG", "3S.JPG", "3SSW.JPG", "3SW.JPG", "3WSW.JPG",
                    "3W.JPG", "3WNW.JPG", "3NW.JPG", "3NNW.JPG"
                            PhPosNm = Replace(TSplt(j), ".JPG", "") '.JPG
                            TSplt(j) = ""
                        Case "4N.JPG", "4NNE.JPG", "4NE.JPG", "4ENE.JPG", "4E.JPG", "4ESE.JPG",
                    "4SE.JPG", "4SSE.JPG", "4S.JPG", "4SSW.JPG", "4SW.JPG", "4WSW.JPG",
                    "4W.JPG", "4WNW.JPG", "4NW.JPG", "4NNW.JPG"
                            PhPosNm = Replace(TSplt(j), ".JPG", "") '.JPG
                            PhPosNm = Replace(PhPosNm, "4", "3")
                            TSplt(j) = ""
                        Case "5N.JPG", "5NNE.JPG", "5NE.JPG", "5ENE.JPG", "5E.JPG", "5ESE.JPG",
                    "5SE.JPG", "5SSE.JPG", "5S.JPG", "5SSW.JPG", "5SW.JPG", "5WSW.JPG",
                    "5W.JPG", "5WNW.JPG", "5NW.JPG", "5NNW.JPG"
                            PhPosNm = Replace(TSplt(j), ".JPG", "") '.JPG
                            PhPosNm = Replace(PhPosNm, "5", "3")
                            TSplt(j) = ""
                        Case "1.JPG", "1.GIF", "CU.JPG", "CU.GIF", "DSK.JPG", "DISK.JPG", "CLOSE UP", "C.JPG"
                            PhPosNm = "1"
                        Case "2.JPG", "2.GIF", "OV.JPG", "1M.JPG", "S.JPG"
                            PhPosNm = "2"
                        Case "3.JPG", "3.GIF", "A.JPG"
                            PhPosNm = "3"
                        Case "1NORTH", "2NORTH", "3NORTH"
                            PhPosNm = "3N"
                        Case "1EAST", "2EAST", "3EAST"
                            PhPosNm = "3E"
                        Case "1SOUTH", "2SOUTH", "3SOUTH"
                            PhPosNm = "3S"
                        Case "1WEST", "2WEST", "3WEST"
                            PhPosNm = "3W"
                    End Select
                Next
                ' When no part is recognised, the position defaults to "3".
                If PhPosNm = "" Then PhPosNm = "3"
                If PIDx <> "" Then
                    ' Takes the first record whose field 4 equals PIDx; records with fewer than
                    ' five fields are passed over.
                    For l = LBound(g) To UBound(g)
                        ingObsDtlArr = Split(g(l), "|")
                        If UBound(ingObsDtlArr) > 3 Then
                            If PIDx = ingObsDtlArr(4) Then
                                strPhd = Trim(ingObsDtlArr(2))
                                ' If the name ends with the four characters that start field 10,
                                ' those four and the character before them are cut: "OAK 2004",
                                ' with field 10 starting "2004", becomes "OAK".
                                If Microsoft.VisualBasic.Right(strPhd, 4) = Left(ingObsDtlArr(10), 4) Then strPhd = Left(strPhd, Len(strPhd) - 5)
                                ' Codes below 33 (space and control characters), codes above 126,
                                ' and 34, 42, 47, 58, 60, 62, 63, 92 and 124 (" * / : < > ? \ |)
                                ' become "_". Afterwards "+" and "&" are removed outright.
                                For i = 1 To Len(strPhd)
                                    Select Case Asc(Mid(strPhd, i, 1))
                                        Case Is < 33
                                            Mid(strPhd, i, 1) = "_"
                                        Case 34, 42, 47, 58, 60, 62, 63, 92, 124
                                            Mid(strPhd, i, 1) = "_"
                                        Case Is > 126
                                            Mid(strPhd, i, 1) = "_"
                                    End Select
                                Next
                                strPhd = Replace(strPhd, "+", "")
                                strPhd = Replace(strPhd, "&", "")
                                Exit For
                            End If
                        End If
                    Next
                End If
                'Below is a restriction for re-writing one photo file to another photo file. Therefore we are only going to
                'rename jpg or gif photos with the new naming standard
                If ext = ".jpg" Or ext = ".gif" Or ext = "bmp" Then
                    ' For positions 1 and 2, an existing target means the file keeps its old name,
                    ' gets no report line and is not counted.
                    If PhPosNm = "1" And PIDx <> "" And strPhd <> "" Then
                        strFNm = UCase(PIDx) & "-" & strPhd & "-1-" & RenDate.ToString("yyyyMMdd") & ext
                        If Not File.Exists(strFNm) Then
                            Rename(PhotoName, strFNm)
                            Print(TfileNm, PhotoName, TAB(58), strFNm, TAB(114), d(cc).ToString("yyyyMMdd"))
                            PrintLine(TfileNm, TAB(124), RenDate.ToString("yyyyMMdd"))
                            nRen = nRen + 1
                        End If

                    ElseIf PhPosNm = "2" And PIDx <> "" And strPhd <> "" Then
                        strFNm = UCase(PIDx) & "-" & strPhd & "-2-" & RenDate.ToString("yyyyMMdd") & ext
                        If Not File.Exists(strFNm) Then
                            Rename(PhotoName, strFNm)
                            Print(TfileNm, PhotoName, TAB(58), strFNm, TAB(114), d(cc).ToString("yyyyMMdd"))
                            PrintLine(TfileNm, TAB(124), RenDate.ToString("yyyyMMdd"))
                            nRen = nRen + 1
                        End If
                    ElseIf PIDx <> "" And PhPosNm <> "" And strPhd <> "" Then
                        ' Any other position finds a free name by counting up. Val reads only the
                        ' leading digits, so if the "3N" name exists the next try is " 4" trimmed
                        ' to "4", which drops the direction.
                        strFNm = UCase(PIDx) & "-" & strPhd & "-" & PhPosNm & "-" & RenDate.ToString("yyyyMMdd") & ext
                        If RptIncomp Then
                            strFNm = "RE-" & strFNm
                        End If
                        'Check if file exists
                        Do While File.Exists(strFNm) = True
                            PhPosNm = Trim(Str(Val(PhPosNm) + 1))
                            strFNm = UCase(PIDx) & "-" & strPhd & "-" & PhPosNm & "-" & RenDate.ToString("yyyyMMdd") & ext
                            If RptIncomp Then strFNm = "RE-" & strFNm
                        Loop
                        Rename(PhotoName, strFNm)
                        Print(TfileNm, PhotoName, TAB(58), strFNm, TAB(114), d(cc).ToString("yyyyMMdd"))
                        PrintLine(TfileNm, TAB(124), RenDate.ToString("yyyyMMdd"))
                        nRen = nRen + 1
                    Else
                        ' A file lacking a PID, a record name or a position gets a "~" prefix and
                        ' is listed as not renamed; the next run strips the marker.
                        If PhotoName <> "Photo_Rename_Report.txt" Then
                            strFNm = "~" & PhotoName
                            If Not File.Exists(strFNm) Then
                                Rename(PhotoName, strFNm)
                                rptFYN = rptFYN & strFNm & vbNewLine
                                noRen = noRen + 1
                            End If
                        End If
                    End If
                End If
                ' Capped at Maximum because setting Value above it raises an error; files skipped
                ' by the naming-standard test never advance the bar.
                If frmMain.PB.Value < frmMain.PB.Maximum Then
                    frmMain.PB.Value = frmMain.PB.Value + 1
                End If
            End If
        Next
        FileSystem.PrintLine(TfileNm, "")
        ' Str adds a leading space to the positive counts nRen and noRen.
        FileSystem.PrintLine(TfileNm, Str(nRen) & " Photos renamed.")
        FileSystem.PrintLine(TfileNm, "")
        FileSystem.PrintLine(TfileNm, rptFYN)
        FileSystem.PrintLine(TfileNm, Str(noRen) & " Photos were not renamed properly.")
        FileSystem.FileClose(TfileNm)
        frmMain.PB.Visible = False
        Cursor.Current = Cursors.Default
        ' Reached only when no error occurred; the report opens from the photo folder through its
        ' relative name.
        ViewFile(renfl1, True, 0, "Photo Renaming Report", "P", False, False, False)
        Exit Sub
' Reached from On Error or from a helper's ErrMsg. FileClose with no argument closes every file
' opened by FileOpen, including the report. When the jump came from a helper message,
' Err.Description is empty and ErrMsg starts with a line break.
EndSub:
        FileSystem.FileClose()
        frmMain.PB.Visible = False
        Cursor.Current = Cursors.Default
        ErrMsg = Err.Description & vbCrLf & ErrMsg
    End Sub
End Module
