' Builds and reads a fixed-width index over a datasheet text file, so that one station's block can
' be pulled out by byte offset. CreateMarkIndex scans the file once and gathers each station's
' codes until the next header line. It then writes one record per station to the index file and to
' arrDsDataIndex, and ends with a trailer whose offset field holds the file length. LoadNdxFile
' refills arrDsDataIndex from a saved index. GetDsData needs one of these two to have run first:
' it finds a PID's record, reads the bytes between its offset and the next record's offset, and
' can reflow them into description text.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports stdole
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports System.Collections.Generic

Partial Module modDsdata

  Public Sub CreateMarkIndex(ByRef DsDataFile As String, ByRef NdxFile As String, ByRef ErrMsg As String)
    Dim strNetwork As String = ""
    Dim DsDataLine As String = ""
    Dim StationInfo As String = ""
    Dim StationDesc As String = ""
    Dim strNVOld As String = ""
    Dim strPhoto As String = ""
    Dim strPhotoSketch As String = ""
    Dim strHorzOrder As String = ""
    Dim strVertOrder As String = ""
    Dim strHorzAcc As String = ""
    Dim strVertAcc As String = ""
    Dim strDesignation As String = ""
    Dim strCounty As String = ""
    Dim strStatus As String = ""
    Dim strRodProcess As String = ""
    Dim strSpecial As String = ""
    Dim strCorsSite As String = ""
    Dim strSatellite As String = ""
    Dim strMonumentType As String = ""
    Dim strMarkCondition As String = ""
    Dim strDateObserved As String = ""
    Dim strDateMonumented As String = ""
    Dim strHistory As String = ""
    Dim strDsDataPID As String = ""
    Dim strPIDQuad As String = ""
    Dim strDownloadDate As String = ""
    Dim dblNetwork As Double
    Dim lngTemp As Integer
    Dim lngIndex As Integer
    Dim FilePosition As Integer
    Dim strPhotoFiles() As String
    Dim strPIDPhotoList() As String
    ReDim strPIDPhotoList(0)
    Dim strPhotoList As String = ""
    Dim strPhotoPID As String = ""

    On Error GoTo ErrHandler
    If gblPhotoDir = "" Then
      gblPhotoDir = My.Computer.FileSystem.CurrentDirectory & "\"
    End If
    If System.IO.Directory.Exists(gblPhotoDir) Then
      strPhotoFiles = System.IO.Directory.GetFiles(gblPhotoDir, "*.jpg")
      For i As Int16 = LBound(strPhotoFiles) To UBound(strPhotoFiles)
        strPhotoPID = Left(System.IO.Path.GetFileName(strPhotoFiles(i)), 6)
        ReDim Preserve strPIDPhotoList(i)
        strPIDPhotoList(i) = UCase(strPhotoPID)
      Next
      strPhotoList = " " & Join(strPIDPhotoList)
    End If
    Dim lngFileNum As Int16 = FreeFile()
    FileOpen(lngFileNum, DsDataFile, OpenMode.Input)
    frmMain.PB.Value = 0
    frmMain.PB.Maximum = LOF(lngFileNum) \ 4800
    frmMain.PB.Visible = True
    frmMain.ToolStripStatusLabel1.Text = "Creating mark index..."
    Dim FileOut As Int16 = FreeFile()
    FileOpen(FileOut, NdxFile, OpenMode.Output)
    arrDsDataIndex = Nothing
    strNetwork = Space(6)
    strNVOld = Space(6)
    strHorzOrder = " "
    strVertOrder = " "
    strHorzAcc = Space(14)
    strVertAcc = Space(15)
    strDesignation = " "
    strStatus = " "
    strRodProcess = " "
    dblNetwork = 0.0#
    strSpecial = " "
    strCorsSite = " "
    strSatellite = " "
    strMarkCondition = " "
    strPhoto = " "
    strPhotoSketch = " "
    strHistory = " "
    strCounty = " "
    strDateObserved = Space(4)
    strDateMonumented = Space(4)
    strMonumentType = " "
    strDsDataPID = ""
    strPIDQuad = ""
    FilePosition = 1
    Do Until EOF(lngFileNum)
      DsDataLine = LineInput(lngFileNum)
      If (Left(DsDataLine, 25) = Space(25)) Or (DsDataLine = "") Then
        ' Before the first station, skipped lines still count toward the offset, with 2 added
        ' for each CR LF; after it, they count toward the current block size.
        If strDsDataPID = "" Then FilePosition = FilePosition + Len(DsDataLine) + 2 Else lngTemp = lngTemp + Len(DsDataLine) + 2
        GoTo 100
      End If
      If Left(DsDataLine, 7) = "PROGRAM" Then
        If strDsDataPID = "" Then FilePosition = FilePosition + Len(DsDataLine) + 2 Else lngTemp = lngTemp + Len(DsDataLine) + 2
        GoTo 100
      End If
      ' A line starting with 1 and four blanks opens a station block. The first one only seeds
      ' lngTemp and takes the download date after "= ". Each later one closes the previous
      ' station, because strDsDataPID is set once a PID line is seen and is never cleared.
      If Left(DsDataLine, 5) = "1    " Then
        If strDsDataPID = "" Then
          lngTemp = Len(DsDataLine) + 2
          strDownloadDate = Mid(DsDataLine, InStr(DsDataLine, "=") + 2)
          GoTo 100
        Else
          ' The list begins with a space, so a real match is at position 2 or later. An empty PID
          ' makes InStr return 1, which the > 1 test rejects.
          If InStr(1, strPhotoList, strDsDataPID) > 1 Then
            strPhoto = "Y"
          ElseIf strPhoto = "W" Then
            strPhoto = "W"
          Else
            strPhoto = " "
          End If
          If System.IO.File.Exists(gblPhotoDir & strDsDataPID & "sk.jpg") = True Then
            strPhotoSketch = "Y"
          Else
            strPhotoSketch = " "
          End If
          If Trim(strMarkCondition) = "" Then
            If InStr(1, strDesignation, " TANK ") > 0 Or InStr(1, strDesignation, " SPIRE ") > 0 Or InStr(1, strDesignation, " MAST ") > 0 Or InStr(1, strDesignation, " TOWER ") > 0 _
              Or InStr(1, strDesignation, " STACK ") > 0 Or InStr(1, strDesignation, " ANTENNA ") > 0 Or InStr(1, strDesignation, " BEACON ") > 0 Then
              strMarkCondition = "L"
            End If
          End If
          ReDim Preserve arrDsDataIndex(lngIndex)
          arrDsDataIndex(lngIndex) = strDsDataPID & " " & strHorzOrder & " " & strVertOrder & " " & strHorzAcc & " " & strVertAcc & " " & Fmt3(strDesignation, 30) & " " _
            & Fmt3(strCounty, 23) & " " & strStatus & " " & strRodProcess & " " & strSpecial & " " & strCorsSite & " " & strSatellite & " " & strMonumentType & " " _
            & strMarkCondition & " " & strPhoto & " " & strPhotoSketch & " " & strDateMonumented & " " & strDateObserved & " " & strHistory & " " & strNVOld & " " _
            & FilePosition.ToString("000000000") & " " & strNetwork & " " & strPIDQuad & "|"
          PrintLine(FileOut, arrDsDataIndex(lngIndex))
          ' Example: a 60-character first header sets lngTemp to 62, and 3000 bytes of station
          ' lines raise it to 3062. The first record gets offset 000000001, and the next station
          ' starts at 3063. lngTemp then restarts from this header's own length.
          FilePosition = FilePosition + lngTemp
          lngTemp = Len(DsDataLine) + 2
          lngIndex = lngIndex + 1
          strHorzOrder = " "
          strVertOrder = " "
          strHorzAcc = Space(14)
          strVertAcc = Space(15)
          dblNetwork = 0.0#
          strStatus = " "
          strRodProcess = " "
          strSpecial = " "
          strCorsSite = " "
          strSatellite = " "
          strMarkCondition = " "
          strPhoto = " "
          strPhotoSketch = " "
          strHistory = " "
          strMonumentType = " "
          strDateMonumented = Space(4)
          strDateObserved = Space(4)
          strNetwork = Space(6)
          strNVOld = Space(6)
          If frmMain.PB.Value < frmMain.PB.Maximum Then frmMain.PB.Value += 1
        End If
      ElseIf Left(DsDataLine, 1) = " " Then
        ' Each line starting with a blank adds its length plus CR LF to the block size. Later
        ' matches in a block overwrite earlier ones.
        lngTemp = lngTemp + Len(DsDataLine) + 2
        If Mid(DsDataLine, 9, 6) = " CORS " Then strCorsSite = "C"
        If Mid(DsDataLine, 9, 5) = " FBN " Then strRodProcess = "F"
        If Mid(DsDataLine, 9, 5) = " CBN " Then strRodProcess = "C"
        If Mid(DsDataLine, 9, 6) = " PACS " Then strSpecial = "P"
        If Mid(DsDataLine, 9, 6) = " SACS " Then strSpecial = "S"
        If Mid(DsDataLine, 9, 8) = " HT_MOD " Then strMonumentType = "H"
        If Mid(DsDataLine, 9, 10) = " TIDAL BM " Then strStatus = "T"
        If Mid(DsDataLine, 9, 13) = " WATER LEVEL " Then strStatus = "W"
        If Mid(DsDataLine, 9, 14) = " DESIGNATION -" Then strDesignation = Mid(DsDataLine, 25, 35) & " "
        If (Mid(DsDataLine, 8, 6) = "  PID ") And (Trim(Mid(DsDataLine, 25, 6)) <> "") Then strDsDataPID = Mid(DsDataLine, 25, 6)
        If Mid(DsDataLine, 9, 14) = " STATE/COUNTY-" Then
          strCounty = Mid(DsDataLine, 28, 18)
        ElseIf Mid(DsDataLine, 9, 11) = " USGS QUAD " Then
          strPIDQuad = Mid(DsDataLine, 25, 35)
          If InStr(strPIDQuad, "(") > 0 Then
            ' Text from the opening parenthesis on is dropped, and the name is padded back to 35
            ' characters. Without a parenthesis, the raw slice is kept.
            strPIDQuad = Trim(Left(strPIDQuad, InStr(strPIDQuad, "(") - 1))
            strPIDQuad &= Space(35 - Len(strPIDQuad))
          End If
        ElseIf Mid(DsDataLine, 22, 10) = " POSITION-" Then
          strHorzAcc = Mid(DsDataLine, 33, 14)
          strVertAcc = Mid(DsDataLine, 51, 15)
        ElseIf Mid(DsDataLine, 9, 9) = " NETWORK " Then
          ' Sets order 0 and formats the value as 000.00, e.g. 1.5 becomes 001.50. A HORZ ORDER
          ' line later in the same block overrides the 0.
          strHorzOrder = "0"
          dblNetwork = CDbl(Mid(DsDataLine, 55, 5))
          strNetwork = dblNetwork.ToString("000.00")
        ElseIf Mid(DsDataLine, 9, 12) = " HORZ ORDER " Then
          If Mid(DsDataLine, 29, 7) = "SPECIAL" Then strHorzOrder = "S"
          If Mid(DsDataLine, 29, 1) = "A" Then strHorzOrder = "A"
          If Mid(DsDataLine, 29, 1) = "B" Then strHorzOrder = "B"
          If Mid(DsDataLine, 29, 5) = "FIRST" Then strHorzOrder = "1"
          If Mid(DsDataLine, 29, 6) = "SECOND" Then strHorzOrder = "2"
          If Mid(DsDataLine, 29, 5) = "THIRD" Then strHorzOrder = "3"
        ElseIf Mid(DsDataLine, 9, 12) = " VERT ORDER " Then
          If Mid(DsDataLine, 29, 5) = "FIRST" Then strVertOrder = "1"
          If Mid(DsDataLine, 29, 6) = "SECOND" Then strVertOrder = "2"
          If Mid(DsDataLine, 29, 5) = "THIRD" Then strVertOrder = "3"
          If Mid(DsDataLine, 31, 6) = "POSTED" Then strVertOrder = "P"
          If Mid(DsDataLine, 29, 1) = "?" Then strVertOrder = "?"
        ElseIf Mid(DsDataLine, 8, 8) = "_MARKER:" Then
          ' A numeric code in columns 17-18 other than 71 sets condition L.
          If IsNumeric(Mid(DsDataLine, 17, 2)) And Mid(DsDataLine, 17, 2) <> "71" Then strMarkCondition = "L"
        ElseIf Mid(DsDataLine, 8, 12) = "_STABILITY: " Then
          ' The first character of the stability text replaces any condition set earlier in the
          ' block.
          strMarkCondition = Mid(DsDataLine, 20, 1)
        ElseIf Mid(DsDataLine, 8, 12) = "_SATELLITE: " Then
          If InStr(20, DsDataLine, "NOT SUITABLE") > 0 Then strSatellite = "N" Else strSatellite = "Y"
        ElseIf Mid(DsDataLine, 9, 9) = " HISTORY " Then
          ' Each history row overwrites the previous one, so the last rows decide. A MONUMENTED or
          ' FIRST OBSERVED row sets the monumented year and code G. The heading row, with Date in
          ' the year columns, blanks the observed fields. Any other row sets the observed year and
          ' the letter at column 33, with S mapped to O and M to N.
          If Mid(DsDataLine, 33, 10) = "MONUMENTED" Or Mid(DsDataLine, 33, 14) = "FIRST OBSERVED" Then
            strDateMonumented = Mid(DsDataLine, 24, 4)
            strHistory = "G"
          ElseIf Mid(DsDataLine, 24, 4) <> "Date" Then
            strDateObserved = Mid(DsDataLine, 24, 4)
            strHistory = Mid(DsDataLine, 33, 1)
            If strHistory = "S" Then strHistory = "O"
            If strHistory = "M" Then strHistory = "N"
          Else
            strDateObserved = "    "
            strHistory = " "
          End If
          strNVOld = Fmt3(Mid(DsDataLine, 50, 6), 6)
        End If
      Else
        lngTemp = lngTemp + Len(DsDataLine) + 2
      End If
100:
    Loop

    ' No header follows the last station, so its flags and record are produced here after the
    ' loop.
    If InStr(1, strPhotoList, strDsDataPID) > 1 Then
      strPhoto = "Y"
    ElseIf strPhoto = "W" Then
      strPhoto = "W"
    Else
      strPhoto = " "
    End If
    If System.IO.File.Exists(gblPhotoDir & strDsDataPID & "sk.jpg") = True Then
      strPhotoSketch = "Y"
    Else
      strPhotoSketch = " "
    End If
    ReDim Preserve arrDsDataIndex(lngIndex + 1)
    arrDsDataIndex(lngIndex) = strDsDataPID & " " & strHorzOrder & " " & strVertOrder & " " & strHorzAcc & " " & strVertAcc & " " & Fmt3(strDesignation, 30) & " " _
      & Fmt3(strCounty, 23) & " " & strStatus & " " & strRodProcess & " " & strSpecial & " " & strCorsSite & " " & strSatellite & " " & strMonumentType & " " _
      & strMarkCondition & " " & strPhoto & " " & strPhotoSketch & " " & strDateMonumented & " " & strDateObserved & " " & strHistory & " " & strNVOld & " " _
      & FilePosition.ToString("000000000") & " " & strNetwork & " " & strPIDQuad & "|"
    PrintLine(FileOut, arrDsDataIndex(lngIndex))
    FilePosition = FilePosition + lngTemp
    ' The trailer is 134 spaces, 9 digits, 43 spaces and a bar, 187 characters in all. Its offset
    ' field holds the input's byte length, which gives GetDsData an end offset for the last
    ' station.
    arrDsDataIndex(lngIndex + 1) = Space(134) & LOF(lngFileNum).ToString("000000000") & Space(43) & "|"
    PrintLine(FileOut, arrDsDataIndex(lngIndex + 1))
    FileClose(lngFileNum, FileOut)
    frmMain.PB.Visible = False
    frmMain.sbStatusBar.Items(0).Text = "Download date: " & strDownloadDate
    Exit Sub

ErrHandler:
    ' With no argument, FileClose closes both the input and the output file, whichever step
    ' failed.
    FileClose()
    frmMain.PB.Visible = False
    frmMain.ToolStripStatusLabel1.Text = ""
    MsgBox(Err.Description, MsgBoxStyle.Critical, "Create Mark Index")
    Exit Sub
  End Sub

  ''' <summary>
  ''' Join inserts one space after each record's closing bar. Prefixing "| " to both strings lets
  ''' the first record match like the rest, and the hit position in the prefixed string equals the
  ''' record's start in strIndex.
  ''' </summary>
  Public Sub GetDsData(ByRef DsDataFile As String, ByRef strPID As String, ByRef strDesc As String, ByRef ErrMsg As String, Optional ByVal blnTextOnly As Boolean = False)
    Dim DsDataPos As Integer, Length As Integer, Position As Integer
    Dim DsDataLines() As String
    Dim lngFile As Int16
    Dim strIndex As String = ""
    Dim VEC As Boolean

    ReDim DsDataLines(0)
    strDesc = ""
    ErrMsg = ""
    If strPID = "" Then Exit Sub
    strIndex = Join(arrDsDataIndex)
    ' The Binary compare is case-sensitive and accepts the first record whose text begins with
    ' strPID.
    Position = InStr(1, "| " & strIndex, "| " & strPID, CompareMethod.Binary)
    If Position > 0 Then
      ' The offset field starts 134 characters into a record. Adding 188 reaches the next record's
      ' offset field, assuming each record is as wide as the 187-character trailer plus one
      ' separator. Example: offsets 1 and 3063 give Length 3062.
      DsDataPos = Val(Mid(strIndex, Position + 134, 9))
      Length = Val(Mid(strIndex, Position + 322, 9))
      Length = Length - DsDataPos
    Else
      ErrMsg = "PID not found!"
      Exit Sub
    End If
    ' Val returns 0 for a blank field, and the DsDataPos > 0 test rejects it. If the file is
    ' missing, strDesc stays empty and no message is set.
    If System.IO.File.Exists(DsDataFile) = True And DsDataPos > 0 Then
      lngFile = FreeFile()
      If Length > 0 Then
        FileOpen(lngFile, DsDataFile, OpenMode.Binary)
        strDesc = Space(Length)
        FileGet(lngFile, strDesc, DsDataPos, False)
        FileClose(lngFile)
        ' Nothing is kept until a line has an apostrophe in column 8. After that, VEC stays True
        ' for the rest of the block.
        If blnTextOnly = True Then
          DsDataLines = Split(strDesc, vbNewLine)
          strDesc = ""
          For c As Integer = LBound(DsDataLines) To UBound(DsDataLines)
            If Mid(DsDataLines(c), 8, 1) = "'" Then VEC = True
            If VEC Then
              ' A line blank in columns 9-80 adds a paragraph break only if strDesc does not
              ' already end in one, so a run of blank lines gives a single break.
              If Trim(Mid(DsDataLines(c), 9, 72)) = "" Then
                If Right(strDesc, 2) <> vbNewLine Then
                  strDesc = strDesc & vbNewLine & vbNewLine
                End If
              Else
                If Mid(DsDataLines(c), 34, 19) = "STATION DESCRIPTION" Then
                  ' Raising c here, with Next adding one more, skips the heading and the line
                  ' after it. The stock recovery phrases below work the same way, while GoTo NextC
                  ' skips only the by-line.
                  c = c + 1
                ElseIf Mid(DsDataLines(c), 34, 16) = "STATION RECOVERY" Then
                  c = c + 1
                ElseIf Trim(Mid(DsDataLines(c), 9, 12)) = "DESCRIBED BY" Then
                  GoTo NextC
                ElseIf Trim(Mid(DsDataLines(c), 9, 16)) = "RECOVERY NOTE BY" Then
                  GoTo NextC
                ElseIf Trim(Mid(DsDataLines(c), 9, 72)) = "RECOVERED AS DESCRIBED." Then
                  c = c + 1
                ElseIf Trim(Mid(DsDataLines(c), 9, 72)) = "RECOVERED IN GOOD CONDITION." Then
                  c = c + 1
                ElseIf Trim(Mid(DsDataLines(c), 9, 72)) = "MARK NOT FOUND." Then
                  c = c + 1
                ElseIf Trim(Mid(DsDataLines(c), 9, 72)) = "MARK RECOVERED IN POOR CONDITION." Then
                  c = c + 1
                Else
                  ' Lines are trimmed and joined with single spaces, so wrapped lines reflow into
                  ' one paragraph.
                  strDesc = strDesc & Trim(Mid(DsDataLines(c), 9, 72)) & " "
                End If
              End If
            End If
NextC:
          Next
        End If
      Else
        ErrMsg = "Invalid description Length!"
      End If
    End If

  End Sub

  ''' <summary>
  ''' PrintLine ended each line with CR LF, so the split gives one record per element, plus an empty
  ''' element after the trailer. That element only adds a trailing space when GetDsData joins the
  ''' array, so its offsets still line up.
  ''' </summary>
  Public Sub LoadNdxFile(ByRef NdxFile As String)

    Dim FileNum As Int16 = FreeFile()
    FileOpen(FileNum, NdxFile, OpenMode.Input)
    Dim strIndex As String = InputString(1, LOF(FileNum))
    FileClose(FileNum)
    arrDsDataIndex = Split(strIndex, vbNewLine)

  End Sub

End Module
