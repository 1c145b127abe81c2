' Maintains a random-access descriptor file of fixed-length Desc records and classifies the turn
' between two azimuths. Each file routine opens the file on a FreeFile channel with the record
' length from Len(Desc), reads into or writes from the shared module-level Desc variable, and
' reports failure through ErrMsg instead of raising. The photo and recovery loops start at record
' 2, leaving record 1 untouched. The record length of the file must match the layout of Desc for
' the record counts to come out right.
Imports System.IO
Partial Module modWriteDesc

    ''' <summary>
    ''' Removes a point by overwriting its slot with a blank record, so the file keeps its length
    ''' and record numbering.
    ''' </summary>
    Public Sub DeleteRecord(ByRef DesFName As String, ByRef SSN As Short, ByRef ErrMsg As String)
        On Error GoTo ErrHandler
        ErrMsg = ""
        Dim i As Short
        Dim RecLen As Integer
        Dim NumRecs As Integer
        RecLen = Len(Desc) ' Set length of record
        i = FreeFile()
        ' Desc must be cleared before the FilePut below, because that call writes the whole
        ' variable into the slot.
        ClearDescVariable()
        FileOpen(i, DesFName, OpenMode.Random, OpenAccess.Default,
                 OpenShare.Shared, RecLen) 'Open master DES file
        If FileSystem.LOF(i) >= RecLen Then NumRecs = FileSystem.LOF(i) / RecLen ' Calculate number of records

        ' A zero from RecordNumber means the point has no slot; for example, SSN 42 gives the
        ' message "Record not found for point 0042".
        If RecordNumber(SSN) = 0 Then
            ErrMsg = "Record not found for point " & SSN.ToString("0000")
            FileSystem.FileClose(i)
        Else
            FilePut(i, Desc, RecordNumber(SSN))
            FileSystem.FileClose(i)
        End If
        Exit Sub
ErrHandler:
        FileSystem.FileClose(i)
        ErrMsg = "Could not write to .des file!"
        Exit Sub
    End Sub

    Public Sub UpdtPhotoStatus(ByRef DesFName As String, ByRef ErrMsg As String)
        '**  Updates the photo field if a photo exists in the FIM\photos directory

        Dim strjpg() As String
        Dim strArr() As String
        Dim strdesg As String = ""
        Dim strpid As String = ""
        Dim des, ii, j As Short
        Dim recs, i, oldlen As Integer

        On Error GoTo ErrHandler
        ErrMsg = ""
        ReDim strjpg(0)
        gblPhotoDir = Trim(RemNull(gblPhotoDir))
        If IO.Directory.Exists(gblPhotoDir) Then
            strjpg = IO.Directory.GetFiles(gblPhotoDir, "*.jpg")
            For ii = LBound(strjpg) To UBound(strjpg)
                ' Lowercasing the names and turning underscores into spaces lets them match the
                ' trimmed, lowercased Pid and Designation values.
                strjpg(ii) = Replace(LCase(IO.Path.GetFileName(strjpg(ii))), "_", " ")
            Next ii

        End If
        oldlen = Len(Desc)
        ' A file holding just one record has no point records to flag, so the routine returns
        ' without opening it.
        recs = FileLen(DesFName) / oldlen
        If recs = 1 Then Exit Sub
        des = FreeFile()
        FileOpen(des, DesFName, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, oldlen)

        For i = 2 To recs
            FileGet(des, Desc, i)
            strdesg = LCase(Trim(Desc.Designation))
            strpid = LCase(Trim(Desc.Pid))

            ' Resetting the flag on every record means a record whose photo has gone loses its
            ' "Y".
            Desc.Photo = " "
            For ii = LBound(strjpg) To UBound(strjpg)
                ' Names with "-3" past the first character are split on hyphens, and any piece can
                ' match; for example, "a12-b7-3.jpg" gives "a12", "b7" and "3.jpg", so a Pid of
                ' "b7" matches. Other names must equal the Pid or Designation plus "ph.jpg", such
                ' as "a12ph.jpg".
                If InStr(2, strjpg(ii), "-3") > 0 Then
                    strArr = Split(strjpg(ii), "-")
                    For j = UBound(strArr) To 0 Step -1
                        If strArr(j) = strpid Then
                            Desc.Photo = "Y"
                        ElseIf strArr(j) = strdesg Then
                            Desc.Photo = "Y"
                        End If
                    Next j
                Else
                    If strjpg(ii) = strpid & "ph.jpg" Then
                        Desc.Photo = "Y"
                    ElseIf strjpg(ii) = strdesg & "ph.jpg" Then
                        Desc.Photo = "Y"
                    End If
                End If
                If Desc.Photo = "Y" Then Exit For
            Next ii
            FilePut(des, Desc, i)

        Next i

        FileClose(des)
        Exit Sub

ErrHandler:
        ' FileClose with no channel closes every open file, which covers the case where the error
        ' struck before des was known.
        FileClose()
        ErrMsg = Err.Description
    End Sub
    Public Sub ConvToRecvr(ByRef strDesFName As String, ByRef ErrMsg As String)
        '****Converts a master DES file to a recover DES file
        '** Clear fields "rcvragcysymbol, rcvrcop, rcvrdate, condition
        'The descriptivetext field (138 characters) is appended to the historicaltext field if it is not blank or does not contain "RECOVERED AS DESCRIBED."
        '*** Assumes the user has agreed with the Mod Rec field
        '** Needed for producing a vertical menu using the compilevert.vbp program.

        Dim d As String = ""
        Dim dv As Short
        Dim y As String = ""
        Dim rec, recLen, j As Integer
        On Error GoTo ErrHandler
        ErrMsg = ""
        If strDesFName = "" Then
            ErrMsg = "No filename specified!"
            Exit Sub
        End If
        If Not File.Exists(strDesFName) Then
            ErrMsg = "File not found!"
            Exit Sub
        End If
        recLen = Len(Desc)
        rec = FileLen(strDesFName) / recLen
        dv = FreeFile()
        FileOpen(dv, strDesFName, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, recLen)

        For j = 2 To rec
            FileGet(dv, Desc, j)
            ' After this step DRCode is either "N" or "R", so the next test sets RecCode to "F"
            ' only for "R" records with a blank Pid, and to "M" for all others.
            If Desc.DRCode = "N" Then
                Desc.RecCode = " "
            Else
                Desc.DRCode = "R"
            End If
            If Trim(Desc.Pid) = "" And Desc.DRCode <> "N" Then
                Desc.RecCode = "F"
            Else
                Desc.RecCode = "M"
            End If
            Desc.RcvrAgcySymbol = ""
            Desc.RcvrCOP = ""
            Desc.RcvrDate = ""
            Desc.Condition = ""

            d = Trim(Desc.DescriptiveText)
            y = Trim(Desc.HistoricalText)

            If d <> "" And d <> "RECOVERED AS DESCRIBED." Then
                If y <> "" Then
                    ' A blank line separates the old historical text from the appended descriptive
                    ' text.
                    y = y & vbCrLf & vbCrLf
                End If
                y = y & d
                ' Keeping the rightmost 4900 characters drops the oldest history when the joined
                ' text is too long.
                y = Right(y, 4900)
                Desc.DescriptiveText = ""
                Desc.HistoricalText = y
            End If
            FilePut(dv, Desc, j)

        Next j
        FileClose(dv)
        Exit Sub

ErrHandler:
        FileClose()
        ErrMsg = Err.Description
    End Sub
    Public Function TurnDir(ByRef AzRad1 As Double, ByRef AzRad2 As Double) As String
        '** determines whether turn is left, right or straight
        Dim AngDeg, Diff As Double
        ' Adding 2π keeps the difference non-negative for azimuths in 0..2π. For example, AzRad1 =
        ' 6.0 and AzRad2 = 0.5 give about 0.783 rad, roughly 44.9°, which returns RIGHT.
        Diff = AzRad2 + 6.283185307179586 - AzRad1
        If Diff > 6.283185307179586 Then Diff = Diff - 6.283185307179586
        AngDeg = modCalcs.RadToDeg(Diff)
        ' Angles within 10° of straight ahead, or within 10° of a full reversal (170–190°), return
        ' STRAIGHT.
        If AngDeg > 10 And AngDeg < 170 Then
            Return "RIGHT"
        ElseIf AngDeg > 190 And AngDeg < 350 Then
            Return "LEFT"
        Else
            Return "STRAIGHT"
        End If
    End Function
End Module
