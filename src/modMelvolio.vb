' Reads bench mark descriptions, rod and instrument support files and leveling observation files,
' and writes reports and derived files from them. The description readers (ReadDesFile, ReadDFile,
' ReadGEODDESC) size the module's per-mark arrays to the highest SSN and fill them by SSN.
' BuildNeighbor, CreateNewMinusOld, CreateUTMFile3, GetEndMarks, GetNumPids and LvlDh then read
' those same arrays, so a reader has to run first. GetRodData and GetInstData keep their support
' files in static arrays between calls and publish rod values through the module's Rod* fields.
' Most routines report failure as text in ErrMsg, where an empty string means success, instead of
' raising an error.
Option Strict Off
Option Explicit On

Imports System.IO

Module modMelvolio
    ''' <summary>
    ''' Set by SortHgzByDate and CheckForRodInst. Being module level, it keeps its value between
    ''' calls, so a century found in one file is still present when the next file is processed.
    ''' </summary>
    Public strCentury As String = ""  '  2-digit century from *10* record
    Public IntCode(20) As String
    Public IntSerial(20) As String
    ''' <summary>
    ''' RodCode, RodStanTemp, RodCOE, RodScale and RodUnits are filled together by GetRodData from
    ''' the matching rods.dat record. They are indexed by the RodNum passed in (1 or 2), and slot 0
    ''' is written when RodNum is 0.
    ''' </summary>
    Public RodCode(2) As String
    Public RodStanTemp(2) As Single
    Public RodCOE(2) As Single
    Public RodScale(2) As Single
    Public RodUnits(2) As String
    Public RodOneCode(20) As String     ' Code of rod (aka initials)
    Public RodOneSerial(20) As String   ' Sight reading serial number (determined from rod code in rods.dat file)
    Public RodTwoCode(20) As String
    Public RodTwoSerial(20) As String
    Public StadiaFactor(20) As Single
    ''' <summary>
    ''' The per-mark arrays from here to State are indexed directly by SSN. RedimPts resizes all of
    ''' them together, and the description readers resize most of them.
    ''' </summary>
    Public arrOrder() As Short          ' vertical order for benchmark
    Public arrClass() As Short          ' vertical class for benchmark
    Public arrROF() As String
    Public AbsFile As String
    Public AdjFile As String
    Public BbkDesFile As String
    Public blnColApp As Boolean
    Public blnDescFd() As Boolean      ' Was leveled by G (-desc-), *40*: True=-desc- or neither specified, False=-net-, -true-, -npd-
    Public blnEBM() As Boolean
    Public blnNR() As Boolean
    Public blnJct() As Boolean
    Public blnLeveledTo() As Boolean
    Public BmsFile As String
    Public ComLvlFile As String
    Public County() As String          ' GE1 - County
    Public Country() As String         ' GE1 - Country
    Public DatFile As String
    Public Des() As String             ' Benchmark Designation
    Public DesEl() As String           ' Elevation in NSDAN format
    ''' <summary>
    ''' DistLimit, MaxCol, MinReads, StdErrTol, SUImbLimit, RunImbLimit, DltaHtDifLimit and tol are
    ''' all filled by GetTolDistLimit, from the column of Defaults.txt chosen by the survey order
    ''' and class.
    ''' </summary>
    Public DistLimit As Single         ' 0.8 mm/times sqrt of passing dist.
    Public DltaHtDifLimit As Double    ' Maximum lvldh difference between marks (m) for removing orthometric correction of 10 um/mile from NRCAN difference.
    Public dtSet() As Date             ' Date of monumentation
    Public EndOfFile As Integer
    Public FileType As Short
    Public GPSID() As String           ' CORS ID
    Public Grav() As String            ' Gravity value (mGal) from A or B record
    Public HDat() As String            ' Horizontal Datum
    Public Hemi1 As String
    Public Hemi2 As String
    ''' <summary>
    ''' ReadDFile raises this to the largest value found in columns 582-585 of the @ records and
    ''' never lowers it.
    ''' </summary>
    Public KeyInOrder As Short
    ' Only if the value of KeyInOrder is True does Melvolio maintain the input order of bench marks
    Public KmlFile As String
    Public Ln As Integer           ' Used to keep track of lines while reading DAT file
    Public MinReads As Short
    Public NmoFile As String
    Public Pid() As String             ' Permanent Identifier
    Public LatLon() As String
    ''' <summary>
    ''' A positive LaR is treated as "coordinates known" by CreateUTMFile3 and GetEndMarks, so an
    ''' unset slot (0) is skipped there.
    ''' </summary>
    Public LaR() As Double             ' Latitude in radians
    Public LoR() As Double             ' Longitude in radians
    Public ListFile As String
    Public MaxCol As Single            ' 1.70 mm, to approximate geodetic coll.
    Public RILoadFile As String
    ''' <summary>
    ''' GetRodData sets this to 200 when the rod units are HC and to 100 for any other units.
    ''' </summary>
    Public RodFactor As Single         ' denominator for reading errors in meters
    Public RptFile As String
    Public RunImbLimit As Single       ' Maximum accumulated imbalance allowed between setups
    Public Runnings As Short
    Public Stab() As String            ' Stability - from Desc file
    Public State() As String    ' State where benchmark is located
    Public StdErrTol As Single         ' allowable number passed to MDB
    Public SttFile As String
    Public SUImbLimit As Single        ' Maximum imbalance per setup in meters
    Public TranFile As String
    ''' <summary>
    ''' GetTolDistLimit stores the section misclosure here with one decimal. CreateNewMinusOld
    ''' multiplies Val(tol) by the square root of a section distance to get the allowable
    ''' difference.
    ''' </summary>
    Public tol As String               ' Maximum allowable difference as value input by user
    Public strRiverLVL As String       ' Maximum aporox difference to ignore river crossings
    Public strNearSide As String       ' prefered rod reading when no near crossroad is found (L, R, C, B).
    Public strATargSep As String       '   "     target spacing in meters for solars on survey grade, default = 70
    Public strBTargSep As String       '   "          "         "                   "               "     "     = 128

    ' This function redimensions, but does not clear, benchmark arrays in Melvolio.
    Function RedimPts(ByVal intSSN As Integer, ByVal blnPreserve As Boolean) As Boolean
        ' With blnPreserve True, values up to the new upper bound are kept and any new slots get
        ' default values. With False, every element is reset. Either way the upper bound becomes
        ' intSSN, so valid SSNs run 0..intSSN. The function always returns True.
        If blnPreserve = True Then
            ReDim Preserve arrOrder(intSSN)           ' vertical order for benchmark
            ReDim Preserve arrClass(intSSN)           ' vertical class for benchmark
            ReDim Preserve modMelvolio.blnDescFd(intSSN)
            ReDim Preserve modMelvolio.blnEBM(intSSN)
            ReDim Preserve modMelvolio.blnNR(intSSN)
            ReDim Preserve modMelvolio.blnJct(intSSN)
            ReDim Preserve modMelvolio.blnLeveledTo(intSSN)
            ReDim Preserve modMelvolio.County(intSSN)
            ReDim Preserve modMelvolio.Country(intSSN)
            ReDim Preserve modMelvolio.Des(intSSN)
            ReDim Preserve modMelvolio.DesEl(intSSN)
            ReDim Preserve modMelvolio.dtSet(intSSN)
            ReDim Preserve modMelvolio.GPSID(intSSN)
            ReDim Preserve modMelvolio.Grav(intSSN)
            ReDim Preserve modMelvolio.HDat(intSSN)
            ReDim Preserve modMelvolio.LatLon(intSSN)
            ReDim Preserve modMelvolio.LaR(intSSN)
            ReDim Preserve modMelvolio.LoR(intSSN)
            ReDim Preserve modMelvolio.Pid(intSSN)
            ReDim Preserve modMelvolio.Stab(intSSN)
            ReDim Preserve modMelvolio.State(intSSN)
        Else
            ReDim arrOrder(intSSN)           ' vertical order for benchmark
            ReDim arrClass(intSSN)           ' vertical class for benchmark
            ReDim modMelvolio.blnDescFd(intSSN)
            ReDim modMelvolio.blnEBM(intSSN)
            ReDim modMelvolio.blnNR(intSSN)
            ReDim modMelvolio.blnJct(intSSN)
            ReDim modMelvolio.blnLeveledTo(intSSN)
            ReDim modMelvolio.County(intSSN)
            ReDim modMelvolio.Country(intSSN)
            ReDim modMelvolio.Des(intSSN)
            ReDim modMelvolio.DesEl(intSSN)
            ReDim modMelvolio.dtSet(intSSN)
            ReDim modMelvolio.GPSID(intSSN)
            ReDim modMelvolio.Grav(intSSN)
            ReDim modMelvolio.HDat(intSSN)
            ReDim modMelvolio.LatLon(intSSN)
            ReDim modMelvolio.LaR(intSSN)
            ReDim modMelvolio.LoR(intSSN)
            ReDim modMelvolio.Pid(intSSN)
            ReDim modMelvolio.Stab(intSSN)
            ReDim modMelvolio.State(intSSN)
        End If

        RedimPts = True

    End Function

    Public Sub ReadDesFile(ByRef ErrMsg As String)

        ' This routine reads description information from the
        ' output of the WriteDesc program instead of using the .BBK file.
        ' Just as much data is obtained from the Desc file as from the
        ' Bbk file.

        Dim FN As Short, Rec As Integer, LineLen As Integer, TotRecs As Integer
        Dim strLat As String = "", strLon As String = "", strHeader As String = ""
        Dim SSN As Short

        On Error GoTo ReadDesErr

        'By now, the file has been scanned by WriteDesc during the
        'CheckForParams routine and the values of HighSSN and LowSSN are known.
        'To be safe, re-check the file to find the values. arrOrder. etc.
        'are dimensioned to the high SSN, and some SSNs may not have a description record.
        modWriteDesc.GetHighestSSN(ErrMsg)

        ' GetHighestSSN reports failure through ErrMsg. When it fails, the arrays are left
        ' untouched and no file is opened.
        If ErrMsg <> "" Then
            Exit Sub
        End If

        ' Arrays get one slot past HighSSN. They are rebuilt without Preserve, so values loaded by
        ' an earlier reader are discarded.
        ReDim arrOrder(modWriteDesc.HighSSN + 1)           ' vertical order for benchmark
        ReDim arrClass(modWriteDesc.HighSSN + 1)           ' vertical class for benchmark
        ReDim blnEBM(modWriteDesc.HighSSN + 1)
        ReDim blnNR(modWriteDesc.HighSSN + 1)
        ReDim blnJct(modWriteDesc.HighSSN + 1)
        ReDim blnLeveledTo(modWriteDesc.HighSSN + 1)
        ReDim County(modWriteDesc.HighSSN + 1)
        ReDim Country(modWriteDesc.HighSSN + 1)
        ReDim Des(modWriteDesc.HighSSN + 1)
        ReDim DesEl(modWriteDesc.HighSSN + 1)
        ReDim dtSet(modWriteDesc.HighSSN + 1)
        ReDim GPSID(modWriteDesc.HighSSN + 1)
        ReDim Grav(modWriteDesc.HighSSN + 1)
        ReDim HDat(modWriteDesc.HighSSN + 1)
        ReDim LatLon(modWriteDesc.HighSSN + 1)
        ReDim LaR(modWriteDesc.HighSSN + 1)
        ReDim LoR(modWriteDesc.HighSSN + 1)
        ReDim Pid(modWriteDesc.HighSSN + 1)
        ReDim Stab(modWriteDesc.HighSSN + 1)
        ReDim State(modWriteDesc.HighSSN + 1)

        ' Desc is a fixed-length record structure. Its length is the record length of the
        ' random-access file, and the record count is the file length divided by that length.
        LineLen = Len(Desc)
        ' Under Option Strict Off, the Double quotient is rounded to the nearest whole number when
        ' it is assigned to the Integer TotRecs.
        TotRecs = FileLen(DesFile) / LineLen
        FN = FreeFile()
        FileOpen(FN, DesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Default, LineLen)

        'First Record are the desc file header, *24*.
        FileGet(FN, Desc, 1)
        ' Header fields are cut from fixed columns of the header text: accession 38-45, part
        ' 46-49, job code 50-51, agency category 52, agency 53-58, agency name 59-138, title
        ' 140-419, comment 421-1190. They are saved as application settings and shown on
        ' frmDataSet.
        strHeader = RemNull(Desc.DescriptiveText)
        SaveSetting(My.Application.Info.Title, "Settings", "Accession", Trim(Mid(strHeader, 38, 8)))
        SaveSetting(My.Application.Info.Title, "Settings", "PartNumber", Trim(Mid(strHeader, 46, 4)))
        SaveSetting(My.Application.Info.Title, "Settings", "JobCode", Trim(Mid(strHeader, 50, 2)))
        SaveSetting(My.Application.Info.Title, "Settings", "AgcyCat", Trim(Mid(strHeader, 52, 1)))
        SaveSetting(My.Application.Info.Title, "Settings", "Agency", Trim(Mid(strHeader, 53, 6)))
        SaveSetting(My.Application.Info.Title, "Settings", "AgencyFullName", Trim(Mid(strHeader, 59, 80)))
        SaveSetting(My.Application.Info.Title, "Settings", "ProjComment", Trim(Mid(strHeader, 421, 770)))
        ' The project title and the state from the file are used only when the global has no value
        ' yet. gblAgency and gblCOP below are overwritten unconditionally.
        If gblProjTitle = "" Then gblProjTitle = Trim(Mid(strHeader, 140, 280))

        If gblState = "" Then gblState = Desc.State

        With frmDataSet
            .txtAccession.Text = Trim(Mid(strHeader, 38, 8))
            .txtAgcyName.Text = Trim(Mid(strHeader, 59, 80))
            .txtJobCode.Text = Trim(Mid(strHeader, 50, 2))
            .cboAgency.Text = Trim(Mid(strHeader, 53, 6))
            .txtCOPInit.Text = Desc.RcvrCOP
            .cboVDatum.Text = Desc.VDatum
            .cboState.Text = Desc.State
            .cboVOrder.Text = Desc.VOrder
            .cboVClass.Text = Desc.VClass
            .cboHOrder.Text = Desc.HOrder
            .cboHClass.Text = Desc.HClass
        End With

        gblAgency = Desc.RcvrAgcySymbol
        gblCOP = Desc.RcvrCOP
        ' A blank or null-padded state in the header leaves the saved State setting unchanged.
        If Trim(RemNull(Desc.State)) = "" Then
        Else
            SaveSetting(My.Application.Info.Title, "Settings", "State", Desc.State)
        End If


        If TotRecs > 1 Then

            ' Each later record describes one mark and is stored at the index given by its SSNum
            ' field. An SSN beyond the sized bound raises an error, which ReadDesErr turns into
            ' ErrMsg after closing the files.
            For Rec = 2 To TotRecs
                FileGet(FN, Desc, Rec)
                SSN = Val(Desc.SSNum)
                ' The designation is trimmed and cut to 50 characters.
                Des(SSN) = Left(Trim(Desc.Designation), 50)
                Country(SSN) = Desc.Country
                State(SSN) = Desc.State
                County(SSN) = Trim(Desc.County)
                LaR(SSN) = DMSToRad(Desc.Latitude)
                ' RadToDMS rebuilds DMS text from the radian value. A latitude shorter than six
                ' characters is left-padded with zeros ("12345" becomes "012345"), so LatLon keeps
                ' latitude in characters 1-6, where GetLatLonLimits3 and CreateUTMFile3 read
                ' degrees, minutes and seconds.
                RadToDMS(LaR(SSN), strLat, 4, 0, False, False)
                If Len(strLat) < 6 Then strLat = New String("0"c, 6 - Len(strLat)) & strLat
                LoR(SSN) = DMSToRad(Desc.Longitude)
                RadToDMS(LoR(SSN), strLon, 4, 0, False, True)
                LatLon(SSN) = strLat & strLon
                Pid(SSN) = RemNull(Desc.Pid)
                DesEl(SSN) = Desc.OHt
                ' A modeled gravity below 10000 is rewritten in the record itself with one
                ' decimal, and is then copied into Grav.
                If Val(Desc.ModGrav) < 10000 Then Desc.ModGrav = Fmt(Desc.ModGrav, "######.#")
                GPSID(SSN) = Desc.CORSID
                Grav(SSN) = Desc.ModGrav

                Stab(SSN) = Desc.StabOver
                ' Only the first four characters of MonDate are used, as a year. The mark's date
                ' becomes January 1 of that year.
                If isValidDate(Desc.MonDate) Then dtSet(SSN) = CDate("01/01/" & Left(Desc.MonDate, 4))
                ' blnEBM is True only when the vertical source is A and the order is 1 or 2. An
                ' order-3 mark still gets arrOrder and arrClass but not blnEBM.
                If Desc.VSource = "A" Then
                    If Desc.VOrder = "1" Or Desc.VOrder = "2" Then
                        blnEBM(SSN) = True
                    Else
                        blnEBM(SSN) = False
                    End If
                Else
                    blnEBM(SSN) = False
                End If
                ' Any order other than 1, 2 or 3, including a blank, stores 0 for both order and
                ' class.
                If Desc.VOrder = "1" Or Desc.VOrder = "2" Or Desc.VOrder = "3" Then
                    arrOrder(SSN) = Val(Desc.VOrder)
                    arrClass(SSN) = Val(Desc.VClass)
                Else
                    arrOrder(SSN) = 0
                    arrClass(SSN) = 0
                End If
                ' blnNR is only ever set to True here. The array was just rebuilt, so marks
                ' without condition N stay False.
                If Desc.Condition = "N" Then blnNR(SSN) = True
            Next Rec

        End If

        FileClose(FN)

        Exit Sub

ReadDesErr:

        ' FileClose with no argument closes every file opened with FileOpen, not just FN.
        FileClose()
        ErrMsg = Err.Description

    End Sub

    ''' <summary>
    ''' Reads a card-image description file through FTA. It keys each *10* record's fields by the
    ''' SSN in columns 11-14, and stores the later *13* and *20* records under that same SSN.
    ''' </summary>
    Public Sub ReadGEODDESC(ByRef ErrMsg As String)

        ' Replaced by ReadDesFile

        Dim OSSN As Short
        Dim j As Integer
        Dim FileArr() As String

        Dim strFileType As String = ""
        ReDim FileArr(0)

        On Error GoTo ReadDESErr

        FTA(BbkDesFile, FileArr, strFileType, ErrMsg, False)

        If ErrMsg <> "" Then Exit Sub

        'First, find highest SSN in description file
        modWriteDesc.HighSSN = 1
        ' The first pass only finds the highest SSN among the *10* records (record type in columns
        ' 8-9, SSN in 11-14). HighSSN starts at 1, so a file with no *10* records still sizes the
        ' arrays to 1.
        For j = LBound(FileArr) To UBound(FileArr)
            If Mid(FileArr(j), 8, 2) = "10" Then
                OSSN = CShort(Val(Mid(FileArr(j), 11, 4)))
                If OSSN > modWriteDesc.HighSSN Then modWriteDesc.HighSSN = OSSN
            End If
        Next

        ' The arrays are sized exactly to HighSSN and earlier contents are dropped. LatLon alone
        ' gets one extra slot.
        ReDim arrOrder(modWriteDesc.HighSSN)           ' vertical order for benchmark
        ReDim arrClass(modWriteDesc.HighSSN)           ' vertical class for benchmark
        ReDim blnEBM(modWriteDesc.HighSSN)
        ReDim blnNR(modWriteDesc.HighSSN)
        ReDim blnJct(modWriteDesc.HighSSN)
        ReDim blnLeveledTo(modWriteDesc.HighSSN)
        ReDim County(modWriteDesc.HighSSN)
        ReDim Country(modWriteDesc.HighSSN)
        ReDim Des(modWriteDesc.HighSSN)
        ReDim DesEl(modWriteDesc.HighSSN)
        ReDim dtSet(modWriteDesc.HighSSN)
        ReDim Grav(modWriteDesc.HighSSN)
        ReDim HDat(modWriteDesc.HighSSN)
        ReDim LatLon(modWriteDesc.HighSSN + 1)
        ReDim LaR(modWriteDesc.HighSSN)
        ReDim LoR(modWriteDesc.HighSSN)
        ReDim Pid(modWriteDesc.HighSSN)
        ReDim Stab(modWriteDesc.HighSSN)
        ReDim State(modWriteDesc.HighSSN)


        ' In the second pass, a *10* record sets OSSN, and the *13* designation and *20* date
        ' records that follow are stored under that same OSSN. They therefore have to come after
        ' their *10* record.
        For j = LBound(FileArr) To UBound(FileArr)
            If Mid(FileArr(j), 8, 2) = "10" Then
                OSSN = CShort(Val(Mid(FileArr(j), 11, 4)))
                ' LowSSN is only lowered here and is not reset at entry, so its starting value is
                ' whatever an earlier reader left.
                If OSSN < modWriteDesc.LowSSN Then modWriteDesc.LowSSN = OSSN
                If OSSN > modWriteDesc.HighSSN Then modWriteDesc.HighSSN = OSSN
                ' LatLon joins latitude from columns 18-23 with longitude from columns 25-31, 13
                ' characters in all. This is the DDMMSS plus DDDMMSS layout parsed elsewhere in
                ' this module.
                LatLon(OSSN) = Mid(FileArr(j), 18, 6) & Mid(FileArr(j), 25, 7)
                LaR(OSSN) = DMSToRad(Mid(FileArr(j), 18, 6))
                LoR(OSSN) = DMSToRad(Mid(FileArr(j), 25, 7))
                Country(OSSN) = modWriteDesc.gblCountry
                State(OSSN) = Mid(FileArr(j), 47, 2)
                County(OSSN) = Trim(Mid(FileArr(j), 49, 20))
                Pid(OSSN) = Mid(FileArr(j), 73, 6)
            ElseIf Mid(FileArr(j), 8, 2) = "13" Then
                Des(OSSN) = Trim(Mid(FileArr(j), 11, 40))
            ElseIf Mid(FileArr(j), 8, 2) = "20" Then
                ' Columns 33-36 of a *20* record are read as a year, and dtSet becomes January 1
                ' of that year when isValidDate accepts it.
                If isValidDate(Trim(Mid(FileArr(j), 33, 4))) Then dtSet(OSSN) = CDate("01/01/" & Trim(Mid(FileArr(j), 33, 4)))
            End If
        Next j

' The loop falls through into this label as well. With no error raised, Err.Description is empty,
' so ErrMsg ends empty on success.
ReadDESErr:

        ErrMsg = Err.Description

    End Sub

    ''' <summary>
    ''' Reads a .dsc file twice. The first pass reads it as text to find the SSN range. The second
    ''' reads it as a binary stream, where a one-character tag decides how many characters follow
    ''' and what they fill.
    ''' </summary>
    Public Sub ReadDFile(ByRef strDscFName As String, ByRef ErrMsg As String)

        ' In version 3, this subroutine reads the .dsc file and still accepts
        ' version 2 records.
        ' In version 4, this subroutine only reads records with a *@*and the F,
        ' e, f, N, and * records for compatibility with older .dsc files.  All
        ' other information previously read from the .dsc file is read from the
        '  geod. desc. compilation (GEODDESC.dat) file with routine ReadGEODDESC

        Dim SN As Short, FN As Integer, RecPos As Integer
        Dim strTag As String = "", strFiCon As String, RT As String = ""
        Dim Rec As Integer
        Dim MoN As String
        Dim DSArr() As String

        strFiCon = ""

        ' .BBK filename for *** TOGETHER WITH P BOOK *** entries

        FTS(strDscFName, strFiCon, ErrMsg)

        If ErrMsg <> "" Then Exit Sub

        ' Each piece after an @ starts with the 4-digit SSN of that description. A piece whose
        ' first four characters have no positive value, such as the text before the first @, is
        ' ignored when finding the range.
        DSArr = Split(strFiCon, "@")

        ' These starting values are bounds that any real SSN beats. LowSSN falls from 9999 and
        ' HighSSN rises from 1.
        modWriteDesc.LowSSN = 9999
        modWriteDesc.HighSSN = 1

        For Rec = LBound(DSArr) To UBound(DSArr)

            SN = CType(Val(Left(DSArr(Rec), 4)), Short)
            If SN > 0 Then
                If SN < modWriteDesc.LowSSN Then modWriteDesc.LowSSN = SN
                If SN > modWriteDesc.HighSSN Then modWriteDesc.HighSSN = SN
            End If

        Next

        ' Preserve keeps values already loaded by an earlier reader for SSNs within the new bound.
        RedimPts(modWriteDesc.HighSSN, True)

        FN = FreeFile()
        FileOpen(FN, strDscFName, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        RecPos = 1

        ' A zero-length file closes all open files and returns an error before any record is read.
        If LOF(FN) = 0 Then FileClose() : ErrMsg = "Zero-length .dsc file!" : Exit Sub

        ' Each pass of the loop reads one tag character and then the fixed number of characters
        ' for that tag, or a variable-length string for K and T. A tag not listed reads nothing
        ' more, so the next character is taken as the next tag.
        Do While Not EOF(FN)
            GetFixedString(strTag, 1, FN)

            Select Case strTag

                Case "D"

                    ' Description record, loop thru all lines of record.
                    ' The first header line is version 2.
                    GetFixedString(RT, 191, FN)

                    ' The tag is put back on the front so that the Mid column numbers match the
                    ' record layout. For example, the accession sits in columns 38-45, as in
                    ' ReadDesFile's header.
                    RT = "D" & RT
                    ' version 2 descriptions are not used, because header (D) line
                    ' of version 2 does not have geographic data in it.
                    SaveSetting(My.Application.Info.Title, "Settings", "Accession", Trim(Mid(RT, 38, 8)))
                    SaveSetting(My.Application.Info.Title, "Settings", "PartNumber", Trim(Mid(RT, 46, 4)))
                    SaveSetting(My.Application.Info.Title, "Settings", "JobCode", Trim(Mid(RT, 50, 2)))
                    SaveSetting(My.Application.Info.Title, "Settings", "AgcyCat", Trim(Mid(RT, 52, 1)))
                    SaveSetting(My.Application.Info.Title, "Settings", "Agency", Trim(Mid(RT, 53, 6)))
                    SaveSetting(My.Application.Info.Title, "Settings", "AgencyFullName", Trim(Mid(RT, 59, 80)))

                Case "A"

                    'Project title
                    GetFixedString(RT, 280, FN)

                Case "B"

                    'Project comment
                    GetFixedString(RT, 770, FN)
                    SaveSetting(My.Application.Info.Title, "Settings", "ProjComment", Trim(RT))

                Case "@"

                    ' Long string of SSN, PID, DES, LATLONG, HGTS, ect.
                    GetFixedString(RT, 584, FN)
                    RT = "@" & RT
                    ' SN set here stays in force for the L and M records that follow, which carry
                    ' no SSN of their own. An L or M record before any @ record uses whatever SN
                    ' was left from the first pass.
                    SN = CShort(Val(Mid(RT, 2, 4)))
                    ' An SSN past the range found in the first pass grows the arrays, keeping
                    ' their values.
                    If SN > modWriteDesc.HighSSN Then
                        modWriteDesc.HighSSN = SN
                        RedimPts(modWriteDesc.HighSSN, True)
                    End If
                    blnDescFd(SN) = True
                    ' Column 12 is a condition flag: N sets blnNR. The PID is at 6-11, designation
                    ' at 13-62, country 204-205, state 206-207, county 211-235 and stability at
                    ' 273.
                    If Mid(RT, 12, 1) = "N" Then blnNR(SN) = True
                    Pid(SN) = Mid(RT, 6, 6)
                    Des(SN) = Mid(RT, 13, 50)
                    Country(SN) = Mid(RT, 204, 2)
                    State(SN) = Mid(RT, 206, 2)
                    County(SN) = Trim(Mid(RT, 211, 25))
                    Stab(SN) = Mid(RT, 273, 1)
                    MoN = Mid(RT, 468, 4)
                    ' Only the four-digit year at columns 468-471 is used, giving January 1 of
                    ' that year.
                    If isValidDate(MoN) Then dtSet(SN) = CDate("01/01/" & Mid(RT, 468, 4))
                    ' KeyInOrder keeps the largest value of columns 582-585 over all @ records.
                    If Val(Mid(RT, 582, 4)) > KeyInOrder Then KeyInOrder = CShort(Val(Mid(RT, 582, 4)))

                Case "G"

                    GetFixedString(RT, 16, FN)

                Case "H"

                    GetFixedString(RT, 57, FN)

                Case "J"

                    GetFixedString(RT, 83, FN)

                Case "K"

                    GetVarString(RT, FN)

                Case "L"

                    GetFixedString(RT, 45, FN)
                    RT = strTag & RT
                    ' Hemisphere letters are at columns 2 and 15. LatLon takes 6 latitude and 7
                    ' longitude characters, while LaR and LoR are computed from the full 12- and
                    ' 13-character fields, so the radians can carry more precision than LatLon.
                    Hemi1 = Mid(RT, 2, 1) : Hemi2 = Mid(RT, 15, 1)
                    LatLon(SN) = Mid(RT, 3, 6) & Mid(RT, 16, 7)
                    HDat(SN) = Mid(RT, 30, 2)
                    LaR(SN) = DMSToRad(Mid(RT, 3, 12))
                    LoR(SN) = DMSToRad(Mid(RT, 16, 13))

                Case "M"

                    GetFixedString(RT, 31, FN)
                    RT = "M" & RT
                    ' DesEl is the 10-character height. When columns 12-13 say FT it is converted
                    ' from feet to meters and formatted with three decimals, e.g. 328.083 becomes
                    ' 100.000.
                    DesEl(SN) = Mid(RT, 2, 10)
                    If Mid(RT, 12, 2) = "FT" Then DesEl(SN) = Format(Val(DesEl(SN)) / 3.28083333333333#, "###0.000")
                    ' An order digit of 1, 2 or 3 in column 29 marks an existing bench mark and
                    ' stores its order and its class from column 30. Any other value clears all
                    ' three.
                    If Mid(RT, 29, 1) = "1" Or Mid(RT, 29, 1) = "2" Or Mid(RT, 29, 1) = "3" Then
                        blnEBM(SN) = True
                        arrOrder(SN) = CShort(Val(Mid(RT, 29, 1)))
                        arrClass(SN) = CShort(Val(Mid(RT, 30, 1)))
                    Else
                        blnEBM(SN) = False
                        arrOrder(SN) = 0
                        arrClass(SN) = 0
                    End If

                Case "T"

                    GetVarString(RT, FN)

                Case "V"

                    GetFixedString(RT, 11, FN)


            End Select
        Loop

        FileClose(FN)

    End Sub

    Public Function IsValidWindSun(ByRef Code As String) As Boolean
        ' This function determines if the current value of
        ' strWindSun is valid but does not test for valid times.

        IsValidWindSun = False

        ' Only the exact strings 0, 1 and 2 pass. A blank, padded or longer value fails.
        Select Case Code
            Case "0", "1", "2"

            Case Else
                Exit Function
        End Select

        IsValidWindSun = True

    End Function

    Public Function IsValidTime(ByRef strTime As String) As Boolean
        ' Determines whether strTime strinng, hhmm, contains a
        ' valid time.

        IsValidTime = False

        ' Hours from the first two characters must be 4 through 22, and minutes, taken from
        ' everything after the second character, must be below 60. "0930" passes, while "0300",
        ' "2315" and "1260" fail.
        If Val(Left(strTime, 2)) < 23 And Val(Left(strTime, 2)) > 3 Then
            If Val(Mid(strTime, 3)) < 60 Then IsValidTime = True
        End If

    End Function

    Public Sub GetTolDistLimit(ByRef Order As String, ByRef VClass As String)

        ' Reads the maximum allowable collimation and reading error from
        ' Defaults.txt.  Also sets the setup and run imbalance limits, the
        ' maximum sight length and the allowable section misclosure.

        Dim LineArr() As String
        Dim Ndx As Short, FN As Short, LoopNdx As Short
        Dim InLine As String = "", strKey As String = ""

        ReDim LineArr(0)

        ' LoopNdx picks the column of each comma-separated list in Defaults.txt. Order 1 class 1
        ' gives 0, order 1 with any other class gives 1, order 2 class 1 gives 2, order 2 with any
        ' other class gives 3, and any other order gives 4.
        If Order = "1" Then
            If VClass = "1" Then
                LoopNdx = 0
            Else
                LoopNdx = 1
            End If
        ElseIf Order = "2" Then
            If VClass = "1" Then
                LoopNdx = 2
            Else
                LoopNdx = 3
            End If
        Else
            LoopNdx = 4
        End If

        FN = FreeFile()
        ' Defaults.txt is read only from SupportFilePath. Each value line needs at least LoopNdx +
        ' 1 comma-separated items.
        FileOpen(FN, SupportFilePath & "Defaults.txt", OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1)

        Do While Not EOF(FN)
            InLine = LineInput(FN)
            ' Lines are lower-cased, so keys in the file match whatever their case.
            InLine = LCase(InLine)
            Ndx = InStr(1, Mid(InLine, 1), "=")
            ' A line with no "=" after its first character keeps strKey and LineArr from the last
            ' keyed line, so that value is assigned again. Example:
            ' "maxcoll=0.30,0.40,0.50,0.60,1.00" with order 2 class 2 uses index 3 and sets MaxCol
            ' to 0.60.
            If Ndx > 1 Then
                strKey = Left(InLine, Ndx - 1)
                LineArr = Split(Mid(InLine, Ndx + 1), ",")
            End If

            Select Case strKey
                Case "maxcoll"

                    MaxCol = CSng(Val(LineArr(LoopNdx)))

                Case "minnumread"

                    MinReads = CShort(Val(LineArr(LoopNdx)))

                Case "maxreaderr"

                    StdErrTol = CSng(Val(LineArr(LoopNdx)))

                Case "setupimbalance"

                    SUImbLimit = CSng(Val(LineArr(LoopNdx)))

                Case "runimbalance"

                    RunImbLimit = CSng(Val(LineArr(LoopNdx)))

                Case "maxsight"

                    DistLimit = CSng(Val(LineArr(LoopNdx)))
                Case "mdsh1-h2"

                    DltaHtDifLimit = Val(LineArr(LoopNdx))

                Case "sectionmisclosure"

                    ' tol keeps one decimal, e.g. a value of 4 is stored as "4.0".
                    tol = Format(Val(LineArr(LoopNdx)), "#0.0")

            End Select
        Loop

        FileClose(FN)

    End Sub

    Public Sub GetLatLonStr(ByRef Latitude As Integer, ByRef Longitude As Integer _
                            , ByRef La As String, ByRef Lo As String)

        ' Get latitude and longitude formatted as DMS
        ' Latitude and longitude are integers of seconds of arc

        Dim DD As Integer, MM As Integer, SS As Integer
        Dim LoDD As Integer, LoMM As Integer, LoSS As Integer

        Lo = ""
        ' Whole seconds are split by integer division. Example: 143130 gives DD = 39 (140400 s),
        ' leaving 2730, so MM = 45 and SS = 30, and La becomes 39°45'30". Longitude is handled the
        ' same way.
        DD = Int(Latitude \ 3600)
        MM = Int((Latitude - (DD * 3600)) \ 60)
        SS = Latitude - (DD * 3600) - (MM * 60)
        LoDD = Int(Longitude \ 3600)
        LoMM = Int((Longitude - (LoDD * 3600)) \ 60)
        LoSS = Longitude - (LoDD * 3600) - (LoMM * 60)
        ' Minutes and seconds below 10 get a leading zero. Degrees are not padded.
        La = Trim(Str(DD)) & Chr(176)              'ANSI value 176 is "Degree Symbol"
        If MM < 10 Then La = La & "0"
        La = La & Trim(Str(MM)) & Chr(39)          ' "'" symbol
        If SS < 10 Then La = La & "0"
        La = La & Trim(Str(SS)) & Chr(34)          '      """
        Lo = Lo & Trim(Str(LoDD)) & Chr(176)       'ANSI value 176 is "Degree Symbol"
        If LoMM < 10 Then Lo = Lo & "0"
        Lo = Lo & Trim(Str(LoMM)) & Chr(39)        ' "'" symbol
        If LoSS < 10 Then Lo = Lo & "0"
        Lo = Lo & Trim(Str(LoSS)) & Chr(34)        '      """

    End Sub

    Public Sub GetRodData(ByRef SerialNo As String, ByRef RodNum As Short _
                          , ByRef Rec As String, ByRef ErrMsg As String)

        ' Retrieves rod data for specified rod serial number into module-level
        ' variables and returns entire file record in Rec.
        '
        ' SerialNo = rod serial number
        ' RodNum   = 1 or 2, 0 to specify no rod number
        ' Rec      = rod record from rods.dat
        Static Rods() As String
        ' Rods and RodsLoaded persist between calls, so rods.dat is read on the first call and
        ' reused. RodNum 0 forces a reload.
        Static RodsLoaded As Boolean
        Dim strFileType As String = ""
        Dim Ndx As Short

        Rec = ""

        If RodsLoaded = False Or RodNum = 0 Then
            ErrMsg = ""
            ' A Rods.dat in the current directory takes precedence over the one under
            ' SupportFilePath.
            If System.IO.File.Exists("Rods.dat") Then
                FTA("Rods.dat", Rods, strFileType, ErrMsg, False)
            Else
                FTA(SupportFilePath & "rods.dat", Rods, strFileType, ErrMsg, False)
            End If
            If ErrMsg <> "" Then Exit Sub
            RodsLoaded = True
        End If

        ' Serial "0" only loads the file. ErrMsg keeps whatever the load produced, and the Rod*
        ' fields are not touched.
        If SerialNo = "0" Then Exit Sub

        ' A load error returns above, before this point. The message is cleared only when a
        ' serial matches.
        ErrMsg = "Data for rod serial number " & Trim(SerialNo) & " not found in rods.dat file!"

        'Skip first rod record, it is for previous instruments.
        For Ndx = 1 To UBound(Rods)
            ' Serials are compared trimmed against columns 14-21, and the first match wins. The
            ' code is at 11-13, standard temperature at 35-38, expansion coefficient at 39-44,
            ' scale at 46-51 and units at 70-71, each stored in the slot for RodNum.
            If Trim(Mid(Rods(Ndx), 14, 8)) = Trim(SerialNo) Then
                Rec = Rods(Ndx)
                RodCode(RodNum) = Mid(Rods(Ndx), 11, 3) 'rd code
                RodStanTemp(RodNum) = Val(Mid(Rods(Ndx), 35, 4)) 'temp
                RodCOE(RodNum) = Val(Mid(Rods(Ndx), 39, 6)) 'COE
                RodScale(RodNum) = Val(Mid(Rods(Ndx), 46, 6)) 'rod scale
                RodUnits(RodNum) = Mid(Rods(Ndx), 70, 2) 'units
                ErrMsg = ""
                Exit For    'Rod found
            End If
        Next

        ' RodFactor follows the units held in the RodNum slot even when no record matched, so a
        ' value stored by an earlier lookup can decide it.
        If RodUnits(RodNum) = "HC" Then
            RodFactor = 200
        Else
            RodFactor = 100
        End If

    End Sub

    Public Sub GetInstData(ByVal InstSrl As String, ByRef InstInfo As String _
                           , ByRef dtObs As Date, ByRef ErrMsg As String)

        ' Retrieves data for specified level serial number into InstInfo.
        ' InstSrl = Instrument serial number
        ' InstInfo = Record in instrument database for desired instrument
        ' dtObs = date of observation

        Static Inst() As String
        ' Inst and blnLoaded persist between calls, so inst.dat is read once. An InstSrl of "0"
        ' forces a reload and returns without a search.
        Static blnLoaded As Boolean
        Dim strFileType As String = ""
        Dim Ndx As Short
        Dim dtCalibrated As Date

        InstInfo = ""

        ' From here on, runtime errors are skipped. An unparsable calibration date therefore
        ' leaves dtCalibrated unchanged, and the search continues.
        On Error Resume Next

        If InstSrl = "" Then
            ErrMsg = "No instrument serial number specified!"
            Exit Sub
        End If


        If blnLoaded = False Or InstSrl = "0" Then
            ' An inst.dat in the current directory takes precedence over the one under
            ' SupportFilePath.
            If System.IO.File.Exists("inst.dat") Then
                FTA("inst.dat", Inst, strFileType, ErrMsg, False)
            Else
                FTA(SupportFilePath & "inst.dat", Inst, strFileType, ErrMsg, False)
            End If
            If ErrMsg <> "" Then Exit Sub
            blnLoaded = True
        End If

        If InstSrl = "0" Then Exit Sub
        ' The message is set in advance and cleared only when a usable record is found.
        ErrMsg = "Instrument " & Trim(InstSrl) & " not found in Inst.dat file!"

        'Skip first instrument record, it is header information.
        For Ndx = 1 To UBound(Inst)
            If Trim(Mid(Inst(Ndx), 14, 8)) = Trim(InstSrl) And Trim(InstSrl) <> "" Then
                ' The calibration date is yyyymmdd in columns 70-77, rebuilt as mm/dd/yyyy. A
                ' blank field keeps the previous dtCalibrated, which is the Date default on the
                ' first match and so is not after dtObs.
                If Trim(Mid(Inst(Ndx), 70, 8)) <> "" Then dtCalibrated = CDate(Mid(Inst(Ndx), 74, 2) & "/" & Mid(Inst(Ndx), 76, 2) & "/" & Mid(Inst(Ndx), 70, 4))
                If dtCalibrated <= dtObs Then
                    InstInfo = Inst(Ndx)
                Else
                    ' A calibration after the observation is an error only if no earlier
                    ' calibration of the same serial qualified. Otherwise the earlier record is
                    ' kept and the message is cleared.
                    If InstInfo = "" Then
                        ErrMsg = "Date of observation (" & Format(dtObs, "MM/dd/yyyy") & ")" & vbCrLf &
                            "before date of instrument " & Trim(InstSrl) & " calibration (" & Format(dtCalibrated, "MM/dd/yyyy") & ")"
                    Else
                        ErrMsg = ""
                    End If
                    Exit For
                End If
            Else
                If InstInfo <> "" Then
                    ErrMsg = ""
                    Exit For
                End If
            End If
        Next
        ' A match on the file's last line ends the loop with no later line to clear the message.
        If InstInfo <> "" Then ErrMsg = ""

    End Sub

    Public Sub CompWtdMn(ByRef Rod1 As Double, ByRef StdEr1 As Double, ByRef Num1 As Short _
         , ByRef Rod2 As Double, ByRef StdEr2 As Double, ByRef Num2 As Short _
         , ByRef WtdMn As Double, ByRef WtdErr As Double, ByRef Num As Short)


        'This subroutine computes a weighted mean and standard error of the mean for
        'the passed parameters and returns new values in Rod1,Std1, Num and Num2
        'Num is the total number of readings in both rods.
        'This routine does not adjust positions when computing a weighted mean.

        'Rod1   reading 1
        'StdEr1 standard error of reading 1
        'Num1   number of reading for reading 1
        'Rod2   reading 2
        'StdEr2 standard error of reading 2
        'Num2   number of readings in reading 2
        'WtdMn  Weighted mean in meters
        'WtdErr Weighted standard error of the mean
        'Num    New value of Num1 if Rod2 = 0

        If StdEr1 = 0 Then StdEr1 = 0.01
        ' Zero inputs get defaults before the mean. Example: Rod1 1.2, StdEr1 0, Num1 0 and all
        ' rod-2 values 0 become StdEr1 = StdEr2 = 0.01, Num1 = Num2 = 1 and Rod2 = 1.2, which
        ' gives Num 2, WtdMn 1.2 and WtdErr 0.01.
        If StdEr2 = 0 Then StdEr2 = StdEr1
        If Num1 = 0 Then Num1 = 1
        If Num2 = 0 Then Num2 = Num1
        ' Rod2 is copied from Rod1 only when Rod1 is larger than 0.01 in size. A zero Rod2 paired
        ' with a small Rod1 is averaged as zero.
        If Rod2 = 0 And Math.Abs(Rod1) > 0.01 Then Rod2 = Rod1

        Num = Num1 + Num2
        ' The mean is the plain average of the two readings. Only WtdErr is weighted, by reading
        ' counts. Example: StdEr1 0.2 with Num1 3 and StdEr2 0.4 with Num2 1 give (0.6 + 0.4) / 4
        ' = 0.25.
        WtdMn = (Rod1 + Rod2) / 2
        WtdErr = (StdEr1 * Num1 + StdEr2 * Num2) / Num
    End Sub

    Public Sub BuildNeighbor(ByRef LevLineNum As Short, ByRef Neighbor(,) As Short, ByRef LowPt As Short, ByRef HighPt As Short _
        , ByRef PointRecord() As String, ByRef GoodRec As Short, ByRef arrBbkRecs() As String)

        ' Constructs the adjacency matrix for use by the shortest path algorithm,
        ' in modSpath.  It also returns an array containing each unique found in the PointRedcord array.

        Dim RodRdg As Single, InstInfo As String = "", z As String = "", strUnits As String = ""
        Dim z10 As String = "", z11 As String = ""
        Dim IntObs As Single, ErrMsg As String = ""
        Dim jj As Short, kk As Short, ll As Short
        Dim RecNum As Short, uc As Short
        ' This local RodFactor hides the module field of the same name. The *41* conversion uses
        ' the value read from the instrument record, not the one set by GetRodData.
        Dim dtObs As Date, RodFactor As Integer
        HighPt = 1

        ' Walks the book records in order. *10* records switch sections on or off, *40* headers
        ' refresh the instrument and rod data, and *41* and *42* records each add one section to
        ' PointRecord starting at index 1.
        For RecNum = LBound(arrBbkRecs) To UBound(arrBbkRecs)
            z10 = arrBbkRecs(RecNum)
            If RecNum < UBound(arrBbkRecs) Then
                'skip multiple *43* setup records (see for instance 86WAT at Spit 2 road mark 20300
                If Mid(arrBbkRecs(RecNum + 1), 7, 4) = "*43*" Then
                    If Mid(arrBbkRecs(RecNum + 1), 36, 1) = "F" Or Mid(arrBbkRecs(RecNum + 1), 36, 1) = "O" Then
                        z10 = ""
                    End If
                End If
            End If

            If Mid(z10, 7, 4) = "*10*" Then
                ' jj = 1 marks a *10* section whose line number (columns 19-22) is blank or equals
                ' LevLineNum. Only such sections contribute *42* records, while *41* records are
                ' taken from every section.
                If Mid(z10, 19, 4) = "    " Or Val(Mid(z10, 19, 4)) = LevLineNum Then
                    jj = 1
                Else
                    jj = 0
                End If
            ElseIf Mid(z10, 7, 4) = "*40*" Then
                ' Each *40* header refreshes the instrument record and the rod-1 data. RodFactor
                ' comes from columns 78-80 of the instrument record and RodUnits(1) from
                ' GetRodData, and both apply to the *41* records that follow. Lookup errors land
                ' in ErrMsg and are not checked here.
                dtObs = CnvDt2(Mid(z10, 11, 6))
                GetInstData(Mid(z10, 20, 8), InstInfo, dtObs, ErrMsg) 'Update InstInfo with lvl information
                RodFactor = Val(Mid(InstInfo, 78, 3))
                GetRodData(Mid(z10, 32, 8), 1, z, ErrMsg)
            ElseIf Mid(z10, 7, 4) = "*41*" Then
                kk = kk + 1
                ReDim Preserve PointRecord(kk)
                ' uc and ll are the SSNs of the two marks of the section, from columns 17-20 and
                ' 21-24.
                uc = Val(Mid(z10, 17, 4))
                ll = Val(Mid(z10, 21, 4))
                z11 = Mid(z10, 48, 1)
                strUnits = Mid(z10, 59, 2)
                If Mid(z10, 49, 10) <> Space(10) Then
                    'Rod1 and rod2 readings given
                    RodRdg = ((Val(Mid(z10, 49, 5)) + Val(Mid(z10, 54, 5))) / 10)
                    Select Case RodUnits(1)
                        Case "CF" 'cfms
                            IntObs = 0.01 * RodRdg * RodFactor
                            IntObs = IntObs / 3.2808333333333333#
                        Case "CM" 'cmms
                            IntObs = 0.01 * RodRdg * RodFactor
                        Case "CY" 'cifm
                            IntObs = 0.01 * RodRdg * RodFactor
                            IntObs = IntObs / 1.0936133
                        Case "HC" 'hch
                            IntObs = 0.005 * RodRdg * RodFactor
                    End Select

                    'Convert to meters
                    IntObs = IntObs / 1000
                    If z11 = "H" Then IntObs = IntObs * 2
                Else
                    'Actual rod readings given (current practice)
                    IntObs = Val(Mid(z10, 61, 5))
                    Select Case strUnits
                        Case "FT" 'feet
                            IntObs = IntObs / 3280.83333333333#
                        Case "KF"
                            IntObs = IntObs / 3.28083333333333#
                        Case "KM"
                        Case "MT"
                            IntObs = IntObs / 1000
                        Case "SM"
                            IntObs = IntObs * 1.609344
                        Case "YD"
                            IntObs = IntObs / 1093.6133
                    End Select

                End If

                ' The key puts the smaller SSN first, so both directions of a section share one
                ' 8-character prefix. For example, uc 12, ll 7 and 0.025 give "000700120.025".
                If uc < ll Then
                    PointRecord(kk) = Format(uc, "0000") & Format(ll, "0000") & Format(IntObs, "0.000")
                Else
                    PointRecord(kk) = Format(ll, "0000") & Format(uc, "0000") & Format(IntObs, "0.000")
                End If

                ' HighPt starts at 1 and LowPt is only ever lowered, so the caller's starting
                ' LowPt acts as the sentinel tested against 10000 below.
                If uc > HighPt Then HighPt = uc
                If uc < LowPt Then LowPt = uc
                If ll > HighPt Then HighPt = ll
                If ll < LowPt Then LowPt = ll

            ElseIf Mid(z10, 7, 4) = "*42*" And jj = 1 Then
                kk = kk + 1
                ReDim Preserve PointRecord(kk)
                uc = Val(Mid(z10, 17, 4))
                ll = Val(Mid(z10, 21, 4))
                IntObs = Val(Mid(z10, 61, 5))
                ' *42* values are converted only for MT and FT. Any other units code keeps the raw
                ' number from columns 61-65.
                If Mid(z10, 59, 2) = "MT" Then
                    IntObs = IntObs / 1000
                ElseIf Mid(z10, 59, 2) = "FT" Then
                    IntObs = IntObs / 3280.83333333333#
                End If

                If uc < ll Then
                    PointRecord(kk) = Format(uc, "0000") & Format(ll, "0000") & Format(IntObs, "0.000")
                Else
                    PointRecord(kk) = Format(ll, "0000") & Format(uc, "0000") & Format(IntObs, "0.000")
                End If

                If uc > HighPt Then HighPt = uc
                If uc < LowPt Then LowPt = uc
                If ll > HighPt Then HighPt = ll
                If ll < LowPt Then LowPt = ll
            End If
        Next RecNum


        ' If no record changed LowPt or HighPt, Neighbor is not built and GoodRec is left as
        ' passed.
        If LowPt = 10000 Or HighPt = 1 Then
            Exit Sub
        End If
        ' In each row, column 10 counts the mark's neighbors and columns 1-9 hold their SSNs, so a
        ' mark can take at most nine. Rows run from 0 to HighPt + 1.
        ReDim Neighbor(HighPt + 1, 10)

        'Sort
        For RecNum = 2 To kk
            z = PointRecord(RecNum)
            jj = RecNum - 1
            Do While (z < PointRecord(jj))
                PointRecord(jj + 1) = PointRecord(jj)
                jj = jj - 1
                If jj = 0 Then Exit Do
            Loop
            PointRecord(jj + 1) = z
        Next RecNum

        ' strip out duplicates
        For jj = 1 To kk
            z10 = PointRecord(jj)
            If Left(PointRecord(jj), 8) <> Left(PointRecord(GoodRec), 8) Then
                GoodRec = GoodRec + 1
                PointRecord(GoodRec) = PointRecord(jj)
            End If
        Next

        ' Each unique pair adds each mark to the other's neighbor list. A mark with more than two
        ' neighbors is flagged in blnJct, which is never cleared here.
        For jj = 1 To GoodRec
            uc = Val(Left(PointRecord(jj), 4))
            ll = Val(Mid(PointRecord(jj), 5, 4))
            Neighbor(uc, 10) += 1
            Neighbor(uc, Neighbor(uc, 10)) = ll
            Neighbor(ll, 10) += 1
            Neighbor(ll, Neighbor(ll, 10)) = uc
            If Neighbor(uc, 10) > 2 Then blnJct(uc) = True
            If Neighbor(ll, 10) > 2 Then blnJct(ll) = True
        Next

    End Sub

    Public Sub CreateUTMFile3(ByRef ErrMsg As String, ByRef blnAllPts As Boolean)

        ' Creates UTMCoords.dat from benchmarks used in least-squares adjustment

        Dim blnPtsExist As Boolean
        Dim zZone As Short, i As Short, LatDeg As Double, LonDeg As Double, ThetaRad As Double, PhiRad As Double, LamRad As Double
        Dim MaxLat As Double, MaxLon As Double, MinLat As Double, MinLon As Double, CenLon As Double
        Dim North As Double, East As Double
        Dim Kp As Double
        Dim ZRec As String = ""
        Dim FN As Short

        ' The zone constants in ZRec come from UTMConst, using the midpoint of the smallest and
        ' largest longitude of the marks. Every mark is then projected in that one zone.
        GetLatLonLimits3(MinLat, MinLon, MaxLat, MaxLon)
        CenLon = (MinLon + MaxLon) / 2
        zZone = 0
        UTMConst(ZRec, DegToRad(CenLon), zZone)

        FN = FreeFile()
        FileOpen(FN, gblAppDataFolder & "UTMCoords.dat", OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1)

        ' A mark is written when it was leveled to (or when blnAllPts is True) and it has LatLon
        ' text.
        For i = LowSSN To HighSSN
            ' Write out coordinates for bench mark only if it is leveled
            If blnLeveledTo(i) = True Or blnAllPts = True Then
                If LatLon(i) <> "" Then
                    ' LatLon is DDMMSS followed by DDDMMSS. For example, "3945301051520" gives 39
                    ' + 45/60 + 30/3600 = 39.7583 for latitude and 105 + 15/60 + 20/3600 =
                    ' 105.2556 for longitude.
                    LatDeg = (Val(Left(LatLon(i), 2)) + Val(Mid(LatLon(i), 3, 2)) / 60) + Val(Mid(LatLon(i), 5, 2)) / 3600
                    LonDeg = Val(Mid(LatLon(i), 7, 3)) + (Val(Mid(LatLon(i), 10, 2)) / 60) + Val(Mid(LatLon(i), 12, 2)) / 3600
                    ' The stored radians take precedence. Degrees parsed from LatLon are used only
                    ' when LaR is not positive.
                    If LaR(i) > 0 Then
                        PhiRad = LaR(i)
                        LamRad = LoR(i)
                    Else
                        PhiRad = DegToRad(LatDeg)
                        LamRad = DegToRad(LonDeg)
                    End If
                    GPPCTM(ZRec, PhiRad, LamRad, North, East, ThetaRad, Kp)
                    ' Each line holds the 4-digit SSN, the 8-digit northing and easting, the first
                    ' 30 characters of the designation and, from column 55, "  3 D " and the PID.
                    Print(FN, Format(i, "0000") & " " & Format(North, "00000000") & " ")
                    Print(FN, Format(East, "00000000") & " " & Left(Des(i), 30))
                    PrintLine(FN, TAB(55), "  3 D " & Pid(i))
                    blnPtsExist = True
                End If
            End If
        Next

        ' If no leveled mark had coordinates, every mark with LatLon is written instead. The file
        ' is then empty only when no mark has coordinates.
        If blnPtsExist = False Then
            For i = LowSSN To HighSSN
                If LatLon(i) <> "" Then
                    LatDeg = (Val(Left(LatLon(i), 2)) + Val(Mid(LatLon(i), 3, 2)) / 60) + Val(Mid(LatLon(i), 5, 2)) / 3600
                    LonDeg = Val(Mid(LatLon(i), 7, 3)) + (Val(Mid(LatLon(i), 10, 2)) / 60) + Val(Mid(LatLon(i), 12, 2)) / 3600
                    If LaR(i) > 0 Then
                        PhiRad = LaR(i)
                        LamRad = LoR(i)
                    Else
                        PhiRad = DegToRad(LatDeg)
                        LamRad = DegToRad(LonDeg)
                    End If
                    GPPCTM(ZRec, PhiRad, LamRad, North, East, ThetaRad, Kp)
                    Print(FN, Format(i, "0000") & " " & Format(North, "00000000") & " ")
                    Print(FN, Format(East, "00000000") & " " & Left(Des(i), 30))
                    PrintLine(FN, TAB(55), "  3 D " & Pid(i))
                End If
            Next
        End If

        FileClose(FN)

    End Sub

    Public Sub GetLatLonLimits3(ByRef MinLat As Double, ByRef MinLon As Double, ByRef MaxLat As Double, ByRef MaxLon As Double)

        ' Determines the maximum and minimum latitude and longitude of
        ' the soft data.  Returns the values in decimal degrees.

        Dim LatitudeDeg As Double, LongitudeDeg As Double

        ' These start values are beaten by any real coordinate. With no usable marks, the results
        ' stay MinLat 90, MaxLat 0, MinLon 360 and MaxLon 0.
        MinLat = 90
        MaxLat = 0
        MinLon = 360
        MaxLon = 0

        For i As Short = LowSSN To HighSSN

            If LatLon(i) <> "" Then
                LatitudeDeg = (Val(Left(LatLon(i), 2)) + Val(Mid(LatLon(i), 3, 2)) / 60) + Val(Mid(LatLon(i), 5, 2)) / 3600
                LongitudeDeg = Val(Mid(LatLon(i), 7, 3)) + (Val(Mid(LatLon(i), 10, 2)) / 60) + Val(Mid(LatLon(i), 12, 2)) / 3600
                ' A zero latitude or longitude is treated as missing and does not widen the
                ' limits.
                If LatitudeDeg <> 0 Then
                    If LatitudeDeg < MinLat Then MinLat = LatitudeDeg
                    If LatitudeDeg > MaxLat Then MaxLat = LatitudeDeg
                End If

                If LongitudeDeg <> 0 Then
                    If LongitudeDeg < MinLon Then MinLon = LongitudeDeg
                    If LongitudeDeg > MaxLon Then MaxLon = LongitudeDeg
                End If
            End If

        Next i

    End Sub

    Public Sub GetConLandScape(ByRef arrAbstract() As String, ByRef arrConnLS() As String, ByRef ErrMsg As String)

        ' gets the connecting landscape from Abstract array and stores it in ConnLS array.
        Dim Ndx As Integer, ConnLSIdx As Short
        Dim StartSSN As String, EndSSN As String, SectDist As String
        Dim InLine As String, SectDist2 As String
        Dim AvgVal As String
        On Error GoTo ErrHandler

        ErrMsg = ""
        ReDim arrConnLS(0)

        ' Stops one line before the end, and returns at the first line starting with @ or with
        ' ELEVATION in columns 23-31. Lines before that stopping point are scanned for marker
        ' lines.
        For Ndx = LBound(arrAbstract) To UBound(arrAbstract) - 1
            InLine = arrAbstract(Ndx)
            If Left(InLine, 1) = "@" Then Exit Sub
            If Mid(InLine, 23, 9) = "ELEVATION" Then Exit Sub

            ' After a marker line, the next line gives StartSSN and a length, and the one
            ' after gives EndSSN and a second length. The smaller positive length is
            ' kept.
            If Left(InLine, 6) = "--  --" Or Left(InLine, 6) = "******" Then
                'This is a path element record

                StartSSN = Left(arrAbstract(Ndx + 1), 4)   'name of possible start node of connecting landscape
                ' The SSN is taken from the first four characters of each line, the length from
                ' columns 67-72, and the average difference from columns 97-106 of the first line.
                SectDist = Mid(arrAbstract(Ndx + 1), 67, 6) 'length of loop, or section distance (m)
                SectDist2 = Mid(arrAbstract(Ndx + 2), 67, 6)
                AvgVal = Mid(arrAbstract(Ndx + 1), 97, 10) 'weighted average elevation difference of the section
                EndSSN = Left(arrAbstract(Ndx + 2), 4)   'name of possible end node of connecting landscape

                ' Example: "  12.5" and "  10.0" keep 10.0. A zero or blank second length keeps
                ' the first.
                If (Val(SectDist2) > 0) And (Val(SectDist2) < Val(SectDist)) Then
                    SectDist = SectDist2
                End If

                ' Only pairs with two positive SSNs are stored, from index 1, as "StartSSN EndSSN
                ' SectDist AvgVal" separated by single spaces.
                If Val(StartSSN) > 0 And Val(EndSSN) > 0 Then
                    ConnLSIdx = ConnLSIdx + 1
                    ReDim Preserve arrConnLS(ConnLSIdx)
                    arrConnLS(ConnLSIdx) = StartSSN & " " & EndSSN & " " & SectDist & " " & AvgVal
                End If
            End If
        Next Ndx

        Exit Sub
ErrHandler:
        ErrMsg = Err.Description

    End Sub

    Public Sub CreateNewMinusOld(ByRef arrConnLS() As String, ByRef blnGetLevelLineInfo As Boolean, ByRef ErrMsg As String)
        ' Does closure analysis against published elevations.
        '
        ' New elevations along the shortest path are compared with the published
        ' elevations, and normal elevation differences between published bench marks
        ' are compared with the observed differences along the shortest path.
        ' A difference that exceeds the allowable is flagged.

        Dim ld As Double, az1 As Double, OldLevDh As Double
        Dim Dist As Single
        Dim StartPt As Short, TiedCount As Short
        Dim FrstCls1 As Short, FrstCls2 As Short, ScndCls1 As Short, ScndCls2 As Short, ThrdCnt As Short
        Dim LineDist As Single
        Dim SavePtr As Short
        Dim MaxDist As Single
        Dim TotalDh As Double
        Dim EndMark As Short
        Dim arrLVarray() As String
        ' PubMark, blnListed, ElevArr and DistArr are sized to HighSSN on entry, and a tie to a
        ' larger SSN aborts with an error.
        Dim PubMark(modWriteDesc.HighSSN) As String
        Dim ShortLine() As Integer
        Dim SecLine As String = ""
        Dim blnMarkIsTied As Boolean
        Dim blnListed(modWriteDesc.HighSSN) As Boolean
        Dim strCategory As String = ""
        Dim NewDif As Double
        Dim ElevArr(modWriteDesc.HighSSN) As Double
        Dim FN As Integer
        Dim i As Short, ElevPtr As Short, CmpCount As Short
        Dim strKey As String = ""
        Dim OldOrder As String, OrdCls As String, NewOrder As String, OrdClsKey As String
        Dim ThrdLine As String = ""
        Dim DltSum1 As Double
        Dim InLine As String = ""
        Dim RecType As Short
        Dim DistArr(modWriteDesc.HighSSN) As Single
        Dim SSN As Short
        Dim PathList As String = ""
        Dim Std_Err As Double
        Dim InData As String = ""
        Dim RiverLine As String = ""
        Dim SideLine As String = ""

        ReDim arrLVarray(0)
        ReDim ShortLine(0)

        ErrMsg = ""

        frmSelectPoints.lstPoints.Items.Clear()     'Clear the points list
        Array.Clear(ElevArr, 0, ElevArr.Length)
        frmSelectPoints.Text = "Select Bench Marks to Compare:"
        ' ThrdLine and OrdCls use gblVOrder and gblVClass as they stand on entry. The *10* records
        ' read below overwrite those globals but not OrdCls, which decides the tie rules.
        ThrdLine = "ORDER " & Format(gblVOrder, "") & " CLASS " & Format(gblVClass, "")

        OrdCls = gblVOrder & gblVClass

        FTA(BbkObsFile, arrLVarray, InData, ErrMsg, False)

        If ErrMsg <> "" Then
            Exit Sub
        End If

        For i = LBound(arrLVarray) To UBound(arrLVarray)
            InLine = arrLVarray(i)
            ' The record type is the number in columns 8-9. Type 10 gives the heading line and
            ' order/class, types 11-14 give the title lines, and each type 30 is a tie to a mark.
            RecType = CShort(Val(Mid(InLine, 8, 2)))
            Select Case RecType
                Case 10
                    SecLine = Trim(Mid(InLine, 11, 8)) & "/" & Trim(Mid(InLine, 19, 4))
                    gblVOrder = Mid(InLine, 46, 1) : gblVClass = Mid(InLine, 47, 1)
                Case 11
                    RiverLine = Trim(Mid(InLine, 11))
                Case 12
                    SideLine = Trim(Mid(InLine, 11))
                Case 13
                    SideLine = SideLine & vbCrLf & Trim(Mid(InLine, 11))
                Case 14
                    SideLine = SideLine & vbCrLf & Trim(Mid(InLine, 11))
                Case 30

                    'work with each ties record
                    SSN = CShort(Val(Mid(InLine, 11, 4)))
                    ' EndMark is the SSN of the first tie, and StartPt ends as the SSN of the
                    ' last. The main-line path is computed between them.
                    If EndMark = 0 Then
                        EndMark = SSN
                    End If
                    StartPt = SSN
                    If SSN > modWriteDesc.HighSSN Then
                        ErrMsg = "Description not found for " & SSN.ToString
                        Exit Sub
                    End If

                    ' The distance is at columns 42-49 and the new elevation at 52-61. MaxDist
                    ' keeps the largest distance for the tie-count warnings at the end.
                    DistArr(SSN) = CSng(Val(Mid(InLine, 42, 8)))
                    If DistArr(SSN) > MaxDist Then MaxDist = DistArr(SSN)
                    ElevArr(SSN) = Val(Mid(InLine, 52, 10))
                    ' The designation, PID and LatLon from the tie record are used only when the
                    ' description gave none. PubMark always records the PID from the tie.
                    If Trim(Des(SSN)) = "" Then Des(SSN) = Mid(InLine, 15, 16)
                    If Trim(Pid(SSN)) = "" Then Pid(SSN) = Mid(InLine, 62, 6)
                    PubMark(SSN) = Trim(Mid(InLine, 62, 6))
                    If Trim(LatLon(SSN)) = "" Then LatLon(SSN) = Mid(InLine, 68)

                    ' blnListed keeps each mark to one list entry. It is cleared and reused
                    ' below to collect published marks once each.
                    If blnListed(SSN) = False Then
                        frmSelectPoints.lstPoints.Items.Add(Format(SSN, "0000") & " " & Des(SSN))
                        blnListed(SSN) = True
                    End If
            End Select
        Next

        ' NewNetwork and LoadNetwork prepare the network that FindPathTree searches. A load error
        ' ends the routine before the report file is opened.
        NewNetwork()

        LoadNetwork(ErrMsg)

        If ErrMsg <> "" Then Exit Sub

        ' Create the New Minus Old Comparison file (*.NMO)

        FN = FreeFile()
        FileOpen(FN, NmoFile, OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1)
        PrintLine(FN, "")
        ' The title lines are centred on a 122-character width by tabbing over half of the spare
        ' width.
        PrintLine(FN, TAB((122 - Len(RiverLine)) / 2), RiverLine)
        PrintLine(FN, TAB((122 - Len(SideLine)) / 2), SideLine)
        PrintLine(FN, TAB((122 - Len(Trim(SecLine))) / 2), SecLine)
        PrintLine(FN, TAB((122 - Len(Trim(ThrdLine))) / 2), ThrdLine)

        'determines the shortest level line between two well connected points using the SPath code
        frmMain.sbStatusBar.Items(0).Text = "Determining shortest paths"
        frmMain.PB.Maximum = UBound(ShortLine)
        frmMain.PB.Value = 0
        frmMain.PB.Visible = True

        FindPathTree(EndMark, StartPt, PathList, Dist, TotalDh, ErrMsg)

        If ErrMsg <> "" Then 'shortest path not found
            FileClose(FN)
            frmMain.PB.Visible = False
            frmMain.sbStatusBar.Items(0).Text = ""
            Exit Sub
        End If

        ' PathList holds 5 characters per SSN, so fewer than 9 characters means fewer than two
        ' marks on the path.
        If Len(PathList) < 9 Then
            ErrMsg = "Invalid path: " & PathList
            FileClose(FN)
            frmMain.PB.Visible = False
            frmMain.sbStatusBar.Items(0).Text = ""
        Else
            PrintLine(FN, "")

            InLine = New String("-"c, 48) & " NEW MINUS OLD COMPARISON " & New String("-"c, 48)
            PrintLine(FN, TAB((90 - Len(Trim(InLine))) / 2), InLine)
            PrintLine(FN, "")
            PrintLine(FN, "")

            Print(FN, "SSN  PID    MARK DESIGNATION", TAB(44), "-DIST-", TAB(51), "---NEW----")
            Print(FN, TAB(62), "---OLD----")
            Print(FN, TAB(73), "DIF (MM)")
            PrintLine(FN, TAB(82), "ALLOWABLE")
            PrintLine(FN, "")

            ' PathList contains the SSNs of the path, 5 characters each
            ElevPtr = 0
            ' Example: "0012 0034 0056 " gives ShortLine = 12, 34, 56.
            Do While ElevPtr * 5 < Len(PathList)
                ReDim Preserve ShortLine(ElevPtr)
                ShortLine(ElevPtr) = Val(Mid(PathList, (ElevPtr * 5) + 1, 4))
                ElevPtr = ElevPtr + 1
            Loop

            For ElevPtr = LBound(ShortLine) To UBound(ShortLine)
                SSN = Val(ShortLine(ElevPtr))
                ' The first mark on the path is always printed with its new minus published
                ' elevation in mm. It starts the running sum and the count, and becomes the base
                ' for the next comparison.
                If ElevPtr = 0 Then
                    Print(FN, Format(SSN, "0000") & " " & Pid(SSN), TAB(13), Left(Des(SSN), 30))
                    Print(FN, TAB(51), Fmt(ElevArr(SSN), "###0.00000"))
                    Print(FN, TAB(62), Fmt(DesEl(SSN), "###0.00000"))
                    PrintLine(FN, TAB(73), Fmt((ElevArr(SSN) - Val(DesEl(SSN))) * 1000, "###0.00"))
                    OldLevDh = (ElevArr(SSN) - Val(DesEl(SSN))) * 1000
                    CmpCount = 1
                    SavePtr = SSN
                Else
                    ' Later marks are compared only when they have a published elevation, and
                    ' SavePtr then moves to them. Each line therefore spans from the previous
                    ' compared mark, passing over marks that have none.
                    If Val(DesEl(SSN)) > 0 Then
                        Dist = Math.Abs(DistArr(SSN) - DistArr(SavePtr))
                        Print(FN, TAB(44), Fmt(Dist, "#0.000"))
                        Print(FN, TAB(51), Fmt(ElevArr(SSN) - ElevArr(SavePtr), "###0.00000"))
                        Print(FN, TAB(62), Fmt(LvlDh(SavePtr, SSN), "###0.00000"))
                        ' NewDif is the new elevation difference minus the published level
                        ' difference (LvlDh), in mm.
                        NewDif = (ElevArr(SSN) - ElevArr(SavePtr) - LvlDh(SavePtr, SSN)) * 1000
                        Print(FN, TAB(73), Fmt(NewDif, "###0.00"))
                        ' The allowable is sqrt(Dist) times tol, with Dist floored at 0.1. With
                        ' Dist 4 and tol 4.0 it is 8.00, so a NewDif of -9.00 gets a star.
                        If Dist < 0.1 Then
                            Print(FN, TAB(82), Fmt(Math.Sqrt(0.1) * Val(tol), "##0.00"))
                            If Math.Abs(NewDif) > (Math.Sqrt(0.1) * Val(tol)) Then Print(FN, " *")
                        Else
                            Print(FN, TAB(82), Fmt(Math.Sqrt(Dist) * Val(tol), "##0.00"))
                            If Math.Abs(NewDif) > (Math.Sqrt(Dist) * Val(tol)) Then Print(FN, " *")
                        End If

                        PrintLine(FN, "")
                        Print(FN, Format(SSN, "0000") & " " & Pid(SSN), TAB(13), Left(Des(SSN), 30))
                        Print(FN, TAB(51), Fmt(ElevArr(SSN), "###0.00000"))
                        Print(FN, TAB(62), Fmt(DesEl(SSN), "###0.00000"))
                        PrintLine(FN, TAB(73), Fmt((ElevArr(SSN) - Val(DesEl(SSN))) * 1000, "###0.00"))
                        OldLevDh = OldLevDh + ((ElevArr(SSN) - Val(DesEl(SSN))) * 1000)
                        CmpCount += 1
                        SavePtr = SSN

                    End If

                End If
            Next ElevPtr

            PrintLine(FN, "")   'Put the mean difference on file
            ' CmpCount is the number of marks compared: the first mark and each later mark
            ' with a published elevation.
            If CmpCount > 0 Then PrintLine(FN, TAB(13), "Mean difference", TAB(73), Fmt(OldLevDh / CmpCount, "###0.00"))
            PrintLine(FN, "")

            PrintLine(FN, "* - Exceeds allowable for order and class of survey.")
            PrintLine(FN, "Note: Only marks along the main line are included in the above analysis.")

            'Collect the published bench marks that were tied
            ReDim ShortLine(0)
            ReDim blnListed(modWriteDesc.HighSSN)
            ElevPtr = 0
            For i = LBound(arrLVarray) To UBound(arrLVarray)
                If Val(Mid(arrLVarray(i), 8, 2)) = 30 Then
                    SSN = CShort(Val(Mid(arrLVarray(i), 11, 4)))
                    If blnEBM(SSN) = True And blnListed(SSN) = False Then
                        ReDim Preserve ShortLine(ElevPtr)
                        ShortLine(ElevPtr) = SSN
                        blnListed(SSN) = True
                        ElevPtr = ElevPtr + 1
                    End If
                End If
            Next i

            PrintLine(FN, "")
            PrintLine(FN, "")
            PrintLine(FN, "")
            PrintLine(FN, New String("-"c, 37) & " CLOSURE ANALYSIS BETWEEN PUBLISHED BENCH MARKS " & New String("-"c, 37))

            PrintLine(FN, TAB(122), "T")
            PrintLine(FN, TAB(85), "PUB ELEV    OBS ELEV   PUB-OBS", TAB(122), "I")
            PrintLine(FN, "FROM BENCH MARK", TAB(38), "TO BENCH MARK", TAB(75), "DIST,KM    DIFF, M     DIFF, M   DIFF, MM  O/C E")
            PrintLine(FN, New String("-"c, 35) & "  " & New String("-"c, 35) & "  " & "-------  ----------  ----------  --------  --- -")

            ' Pairs are compared only when at least two such marks exist. Each pair i < j is
            ' visited once, and a path error closes the report and aborts.
            If ElevPtr > 1 Then
                For i = 0 To UBound(ShortLine) - 1
                    For ElevPtr = i + 1 To UBound(ShortLine)
                        FindPathTree(ShortLine(i), ShortLine(ElevPtr), PathList, Dist, TotalDh, ErrMsg)
                        If ErrMsg <> "" Then
                            FileClose(FN)
                            frmMain.PB.Visible = False
                            frmMain.sbStatusBar.Items(0).Text = ""
                            Exit Sub
                        End If

                        DltSum1 = LvlDh(ShortLine(i), ShortLine(ElevPtr)) 'normal elevation difference
                        ' NewDif is the published level difference minus the observed path
                        ' difference TotalDh, in mm.
                        NewDif = (DltSum1 - TotalDh) * 1000
                        ' find the straight line distance between the two points
                        GeoInv(LaR(ShortLine(i)), LoR(ShortLine(i)), LaR(ShortLine(ElevPtr)), LoR(ShortLine(ElevPtr)), ld, az1, LineDist)
                        LineDist = LineDist / 1000 'convert to km
                        ' Std_Err scales NewDif by the square root of the path distance, floored
                        ' at 0.1. Example: NewDif 10 mm over Dist 4 gives 5, which falls in key 2,
                        ' category 1.
                        If Dist >= 0.1 Then
                            Std_Err = Math.Abs(NewDif / Math.Sqrt(Dist))
                        Else
                            Std_Err = Math.Abs(NewDif / Math.Sqrt(0.1))
                        End If

                        ' Std_Err sets the printed key and category: up to 3 gives 1 1, up to 4
                        ' gives 1 2, up to 6 gives 2 1, up to 8 gives 2 2, up to 12 gives 3 with
                        ' no category, and anything larger gives 4.
                        If Std_Err <= 3 Then
                            strKey = "1"
                            strCategory = "1"
                        ElseIf Std_Err > 3 And Std_Err <= 4 Then
                            strKey = "1"
                            strCategory = "2"
                        ElseIf Std_Err > 4 And Std_Err <= 6 Then
                            strKey = "2"
                            strCategory = "1"
                        ElseIf Std_Err > 6 And Std_Err <= 8 Then
                            strKey = "2"
                            strCategory = "2"
                        ElseIf Std_Err > 8 And Std_Err <= 12 Then
                            strKey = "3"
                            strCategory = " "
                        Else
                            strKey = "4"
                            strCategory = " "
                        End If

                        Print(FN, Format(ShortLine(i), "0000"))
                        Print(FN, TAB(6), Left(Des(ShortLine(i)), 30))
                        Print(FN, TAB(38), Format(ShortLine(ElevPtr), "0000"))
                        Print(FN, TAB(43), Left(Des(ShortLine(ElevPtr)), 30))
                        Print(FN, TAB(75), Fmt(Dist, "##0.000"))
                        Print(FN, TAB(84), Fmt(DltSum1, "###0.00000"))
                        Print(FN, TAB(96), Fmt(TotalDh, "###0.00000"))
                        Print(FN, TAB(108), Fmt(NewDif, "####0.00"))
                        Print(FN, TAB(118), strKey & " " & strCategory)

                        OrdClsKey = strKey & strCategory

                        ' check to determine if the mark can be used as a bounding point for
                        ' order and class of the survey.
                        blnMarkIsTied = False
                        ' A pair can count as a tie only when the straight-line distance is at
                        ' most 5 km, and it is set True only at 0.5 km or more. The order rules
                        ' depend on the survey's OrdCls.
                        If LineDist <= 5 Then
                            ' Order and class digits are joined, and 01, 10 and 20 are mapped to
                            ' 30, 11 and 21, so a missing class reads as class 1.
                            OldOrder = Format(arrOrder(ShortLine(i)), "") & Format(arrClass(ShortLine(i)), "")
                            If OldOrder = "01" Then OldOrder = "30"
                            If OldOrder = "10" Then OldOrder = "11"
                            If OldOrder = "20" Then OldOrder = "21"

                            NewOrder = Format(arrOrder(ShortLine(ElevPtr)), "") & Format(arrClass(ShortLine(ElevPtr)), "")
                            If NewOrder = "01" Then NewOrder = "30"
                            If NewOrder = "10" Then NewOrder = "11"
                            If NewOrder = "20" Then NewOrder = "21"

                            Select Case OrdCls
                                Case "11"
                                    If OldOrder = "11" And NewOrder = "11" And OrdClsKey = "11" Then
                                        If LineDist >= 0.5 Then
                                            blnMarkIsTied = True
                                        Else
                                            blnMarkIsTied = False
                                        End If
                                    End If
                                Case "12"
                                    If Left(OldOrder, 1) = "1" And Left(NewOrder, 1) = "1" And Left(OrdClsKey, 1) = "1" Then
                                        If LineDist >= 0.5 Then
                                            blnMarkIsTied = True
                                        Else
                                            blnMarkIsTied = False
                                        End If
                                    End If
                                Case "21"
                                    If OldOrder <> "11" And OldOrder <> "12" And OldOrder <> "21" Then
                                    ElseIf NewOrder <> "11" And NewOrder <> "12" And NewOrder <> "21" Then
                                    Else
                                        If LineDist >= 0.5 Then
                                            If OrdClsKey = "11" Or OrdClsKey = "12" Or OrdClsKey = "21" Then
                                                blnMarkIsTied = True
                                            Else
                                                blnMarkIsTied = False
                                            End If
                                        End If
                                    End If
                                Case "22"
                                    If OldOrder <> "11" And OldOrder <> "12" And OldOrder <> "21" And OldOrder <> "22" Then
                                    ElseIf NewOrder <> "11" And NewOrder <> "12" And NewOrder <> "21" And NewOrder <> "22" Then
                                    Else
                                        If LineDist >= 0.5 Then
                                            If Left(OrdClsKey, 1) = "1" Or Left(OrdClsKey, 1) = "2" Then
                                                blnMarkIsTied = True
                                            Else
                                                blnMarkIsTied = False
                                            End If
                                        End If
                                    End If
                                Case "30", "3 "
                                    If Val(Left(OldOrder, 1)) < 4 And Val(Left(OldOrder, 1)) < 4 And OrdClsKey <> "4 " Then
                                        If LineDist >= 0.5 Then
                                            blnMarkIsTied = True
                                        Else
                                            blnMarkIsTied = False
                                        End If
                                    End If
                            End Select
                        End If

                        ' Ties are counted and marked Y in the last column. TiedCount is compared
                        ' with the expected number after the loop.
                        If blnMarkIsTied = True Then
                            TiedCount = TiedCount + 1
                            PrintLine(FN, " Y")
                        Else
                            PrintLine(FN, "  ")
                        End If
                    Next
                    PrintLine(FN, "")

                Next

                'get the number of bench marks in each class
                For i = 0 To UBound(ShortLine)
                    ' A class of 0 is written back as 1 into the shared arrClass array before the
                    ' marks are counted by order and class.
                    If arrClass(ShortLine(i)) = 0 Then arrClass(ShortLine(i)) = 1
                    If arrOrder(ShortLine(i)) = 1 And arrClass(ShortLine(i)) = 1 Then FrstCls1 = FrstCls1 + 1
                    If arrOrder(ShortLine(i)) = 1 And arrClass(ShortLine(i)) = 2 Then FrstCls2 = FrstCls2 + 1
                    If arrOrder(ShortLine(i)) = 2 And arrClass(ShortLine(i)) = 1 Then ScndCls1 = ScndCls1 + 1
                    If arrOrder(ShortLine(i)) = 2 And arrClass(ShortLine(i)) = 2 Then ScndCls2 = ScndCls2 + 1
                    If arrOrder(ShortLine(i)) = 3 Then ThrdCnt = ThrdCnt + 1
                Next i

                PrintLine(FN, "Note: 1) Distances shown were determined from the shortest path between bench marks.")
                Print(FN, "      2) If NAVD88 gravity values were available, the orthometric correction has")
                PrintLine(FN, " been removed from the published")
                PrintLine(FN, "         differences to obtain lvldh differences.")
                PrintLine(FN, "Number of existing First Order Class 1 Bench Marks: " & Format(FrstCls1, ""))
                PrintLine(FN, "Number of existing First Order Class 2 Bench Marks: " & Format(FrstCls2, ""))
                PrintLine(FN, "Number of existing Second Order Class 1 Bench Marks: " & Format(ScndCls1, ""))
                PrintLine(FN, "Number of existing Second Order Class 2 Bench Marks: " & Format(ScndCls2, ""))
                PrintLine(FN, "Number of existing Third Order Bench Marks: " & Format(ThrdCnt, ""))
                PrintLine(FN, "")

                ' The warnings depend on MaxDist. Beyond 5, first order expects 4 ties and second
                ' and third order expect 2; otherwise first order expects 2 and the others 1.
                Select Case OrdCls
                    Case "11", "12"
                        If MaxDist > 5 Then
                            If TiedCount < 4 Then PrintLine(FN, "*** Warning - Insufficient number of ties - 4 expected! ***")
                        Else
                            If TiedCount < 2 Then PrintLine(FN, "*** Warning - Insufficient number of ties - 2 expected! ***")
                        End If
                    Case "21", "22", "30" 'ensures an ok number of ties
                        If MaxDist > 5 Then
                            If TiedCount < 2 Then PrintLine(FN, "*** Warning - Insufficient number of ties - 2 expected! ***")
                        Else
                            If TiedCount < 1 Then PrintLine(FN, "*** Warning - Insufficient number of ties - 1 expected! ***")
                        End If
                End Select
                PrintLine(FN, "")
                If OrdCls = "30" Then
                    PrintLine(FN, "*** Vertical Archive does not accept third order leveling! ***")
                    PrintLine(FN, "")
                End If
            End If


            'Put level lines from IDB on file
            If blnGetLevelLineInfo = True Then
                frmMain.sbStatusBar.Items(0).Text = "Getting level lines from IDB"
                frmMain.PB.Maximum = GetNumPids()
                frmMain.PB.Value = 0
                PrintLine(FN, New String("-"c, 49) & " ASSOCIATED LEVEL LINES " & New String("-"c, 49))
                PrintLine(FN, "")
                PrintLine(FN, "PID     DESIGNATION                     ACCESSION(S)")
                PrintLine(FN, "------  ------------------------------- " & New String("-"c, 49))
                For i = LowSSN To HighSSN
                    If PubMark(i) <> "" Then
                        GetLevelLines(Pid(i), InData, gblTimeOut, ErrMsg)
                        If ErrMsg <> "" Then
                            FileClose()
                            frmMain.PB.Visible = False
                            frmMain.sbStatusBar.Items(0).Text = ""
                            Exit Sub
                        End If
                        PrintLine(FN, Pid(i) & "  " & Fmt3(Des(i), 30) & "  " & InData)
                        If frmMain.PB.Value < frmMain.PB.Maximum Then frmMain.PB.Value += 1
                    End If
                Next

            End If

            FileClose(FN)
            frmMain.PB.Visible = False
            frmMain.sbStatusBar.Items(0).Text = ""

        End If

    End Sub

    Public Sub CreateBbkArray(ByRef arrBbkRecs() As String, ByRef arrBbkNdx() As String, ByRef ErrMsg As String)


        ' Reads BBK file and returns contents of entire BBK and return the
        ' index of each benchmark in ndxBBK array.
        '

        Dim kk As Short, uc As Short, ll As Short, i As Short
        Dim MoN As String = "", strFileType As String = ""


        On Error GoTo LABErr

        ErrMsg = ""
        ' The caller's array is dropped before loading. BbkObsFile is used when set, and
        ' RstObsFile otherwise.
        arrBbkRecs = Nothing

        If Trim(BbkObsFile) <> "" Then
            FTA(BbkObsFile, arrBbkRecs, strFileType, ErrMsg, False)
            If ErrMsg <> "" Then Exit Sub
        Else
            FTA(RstObsFile, arrBbkRecs, strFileType, ErrMsg, False)
            If ErrMsg <> "" Then Exit Sub
        End If

        ' arrBbkNdx has to be sized by the caller to cover every SSN in the *41* and *42* records.
        For kk = LBound(arrBbkRecs) To UBound(arrBbkRecs)
            Select Case Mid(arrBbkRecs(kk), 8, 2)
                Case "40"
                    'save current header
                    i = kk
                    MoN = Mid(arrBbkRecs(kk), 11, 6)
                Case "41", "42"
                    uc = Val(Mid(arrBbkRecs(kk), 17, 4))
                    ll = Val(Mid(arrBbkRecs(kk), 21, 4))
                    ' Only *41* and *42* records whose date in columns 11-16 matches the last *40*
                    ' are indexed. Each mark's entry gains " NNNNN", the line index of that *40*
                    ' header, unless that index is already its last entry, e.g. " 00003 00017".
                    If MoN = Mid(arrBbkRecs(kk), 11, 6) Then
                        If Right(arrBbkNdx(uc), 5) <> Format(i, "00000") Then arrBbkNdx(uc) = arrBbkNdx(uc) & " " & Format(i, "00000")
                        If Right(arrBbkNdx(ll), 5) <> Format(i, "00000") Then arrBbkNdx(ll) = arrBbkNdx(ll) & " " & Format(i, "00000")
                    End If
            End Select
        Next

        Exit Sub

LABErr:
        FileClose()
        ErrMsg = Err.Description

    End Sub

    Public Sub SortHgzByDate(ByRef strInFile As String, ByRef strOutFile As String, ByRef ErrMsg As String)

        Dim AbsArrayPntr As Integer, FN As Short
        Dim strFileType As String = "", strRecType As String, strCent As String, strLastRec As String = ""
        Dim SetupRecs As Short, kka As Integer, kkb As Integer
        Dim Hdrst As Boolean
        Dim Num As Integer
        Dim Num2 As Integer  'Num2 is number of *4x* records for current bench mark
        Dim FileArray() As String, ElmArr() As String, Resort() As String
        ReDim FileArray(0), ElmArr(0)


        On Error GoTo SHBDErr


        ' Separates the setup blocks of an hgz file from its other records, sorts the blocks by
        ' date and time, and writes the file back out with non-setup records first.
        FTA(strInFile, FileArray, strFileType, ErrMsg, False)
        If ErrMsg <> "" Then Exit Sub
        FN = FreeFile()
        FileOpen(FN, strOutFile, OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1)

        ' index the setups by date
        For Num = LBound(FileArray) To UBound(FileArray)
            strRecType = Mid(FileArray(Num), 7, 4)
            Select Case strRecType
                Case "*10*"
                    If Hdrst = True Then
                        ErrMsg = "Multiple *10* records found in hgz. file - aborting"
                        FileClose(FN)
                        Exit Sub
                    Else
                        Hdrst = True
                        strCent = Mid(FileArray(Num), 24, 2)
                        ' The century is taken from the *10* record only when it reads 18, 19 or
                        ' 20. Otherwise the first *40* sets it below, unless strCentury already
                        ' holds a value from an earlier call.
                        If strCent = "18" Or strCent = "19" Or strCent = "20" Then strCentury = Mid(FileArray(Num), 24, 2)

                    End If

                    PrintLine(FN, FileArray(Num))

                Case "*40*"

                    If strCentury = "" Then
                        ' The two-digit year decides the century: above 50 gives 19, and 50 or
                        ' less gives 20.
                        If (Val(Mid(FileArray(Num), 11, 2)) > 50) Then   ' if last two digits of year is > 50 then century is 19
                            strCentury = "19"                            ' else century is 20
                        Else
                            strCentury = "20"
                        End If
                    End If

                    AbsArrayPntr = AbsArrayPntr + 1
                    ReDim Preserve ElmArr(AbsArrayPntr)
                    SetupRecs = 1 'setup number
                    If Mid(FileArray(Num + 1), 7, 4) = "*41*" Then
                        ElmArr(AbsArrayPntr) = Format(Num, "00000") & " " & strCentury & Mid(FileArray(Num), 11, 6) & Mid(FileArray(Num), 71, 4) & " " & Format(SetupRecs, "00")
                    ElseIf Mid(FileArray(Num + 1), 7, 4) = "*42*" Then
                        ElmArr(AbsArrayPntr) = Format(Num, "00000") & " " & strCentury & Mid(FileArray(Num), 11, 6) & Mid(FileArray(Num + 1), 26, 4) & " " & Format(SetupRecs, "00")
                    End If

                Case "*41*", "*42*", "*43*"

                    ' The *41*, *42* and *43* records have to share the date of the open *40* (key
                    ' columns 9-14), and each one raises the block's record count.
                    If Mid(FileArray(Num), 11, 6) = Mid(ElmArr(AbsArrayPntr), 9, 6) Then
                        SetupRecs = SetupRecs + 1
                        ElmArr(AbsArrayPntr) = Left(ElmArr(AbsArrayPntr), 18) & " " & Format(SetupRecs, "00")
                    Else
                        ErrMsg = "*40* record missing or out of order!"
                        FileClose(FN)
                        Exit Sub
                    End If

                Case Else

                    ' Other records longer than 10 characters are written straight away, in input
                    ' order. Records of exactly 10 characters are held back, and only the last one
                    ' is written at the end.
                    If Len(FileArray(Num)) > 10 Then
                        ' Flag bench marks (other records <> 10, a blank record separates each bench mark)
                        PrintLine(FN, FileArray(Num))
                    Else
                        If Len(FileArray(Num)) = 10 Then strLastRec = FileArray(Num)
                    End If
            End Select

        Next
        ' sort the setups by date and time
        SortStringList(ElmArr, 7)
        ' ElmArr is passed to SortStringList with 7, the column where its century-date-time key
        ' starts. Each block is then re-read from FileArray, starting at its *40* line, for as
        ' many lines as its record count.
        For kka = 1 To UBound(ElmArr)
            ' define the pointer to the first line of the sub- array
            AbsArrayPntr = Val(Left(ElmArr(kka), 5)) - 1
            ' find the number of lines in the sub- array
            Num2 = Val(Mid(ElmArr(kka), 20, 2))
            ReDim Resort(Num2)
            For kkb = 1 To (UBound(Resort))
                strRecType = Mid(FileArray(AbsArrayPntr + kkb), 8, 2)
                Select Case strRecType
                    Case "40"
                        ' Each line in a block is prefixed with a 4-character time key: the *40*
                        ' uses its own time, or the next line's time when its own is blank. *41*
                        ' and *42* use columns 26-29 and *43* uses 25-28.
                        If Trim(Mid(FileArray(AbsArrayPntr + kkb), 71, 4)) = "" Then
                            Resort(kkb) = Mid(FileArray(AbsArrayPntr + kkb + 1), 26, 4) & " " & FileArray(AbsArrayPntr + kkb)
                        Else
                            Resort(kkb) = Mid(FileArray(AbsArrayPntr + kkb), 71, 4) & " " & FileArray(AbsArrayPntr + kkb)
                        End If
                    Case "41", "42"
                        Resort(kkb) = Mid(FileArray(AbsArrayPntr + kkb), 26, 4) & " " & FileArray(AbsArrayPntr + kkb)
                    Case "43"
                        Resort(kkb) = Mid(FileArray(AbsArrayPntr + kkb), 25, 4) & " " & FileArray(AbsArrayPntr + kkb)
                End Select

            Next kkb
            ' The block is sorted on that prefix, and Mid from column 6 strips the prefix and its
            ' space again before writing.
            SortStringList(Resort, 1)
            For kkb = 1 To (UBound(Resort))
                PrintLine(FN, Mid(Resort(kkb), 6))
            Next kkb
        Next kka
        ' Output the last 10-character record

        PrintLine(FN, strLastRec)
        FileClose(FN)

        Exit Sub

SHBDErr:
        FileClose()
        ErrMsg = Err.Description

    End Sub

    Public Sub RodCalCorr(ByRef RodNum As Short, ByRef RodSerial As String, ByRef RodConst As Double, ByRef RodUnit As Short, ByRef RdScl As String, ByRef RodCalCorr As Double, ByRef ErrMsg As String)

        'Gets rod calibration correction for specified rod and unit reading
        '   RodNum is 1 or 2 to reference arrays
        '   RodSerial is serial number of rod
        '   RodConst is integer portion of rod constant from *40* record
        '   RodUnit is unit reading from *42* record
        '   RdScl is read scale from *40* record
        '   RodCalCorr is returned correction

        Dim Fn1 As Short, InLine As String = "", Ndx As Short
        Dim LstFile As String = ""
        ' The tables and loaded serials persist between calls, so a rod's .LST file is read again
        ' only when the serial for that RodNum changes.
        Static Rod1() As Double, Rod2() As Double, Rod3() As Double, Rod4() As Double
        Static LoadedSerial1 As String = ""
        Static LoadedSerial2 As String = ""

        On Error GoTo GRExit

        ErrMsg = ""

        'determine rod serial number detailed file based on which rod is read
        LstFile = "XXXXXXXX.LST"

        ' The serial replaces the leading X's of the template, e.g. "12345" gives "12345XXX.LST".
        ' The current directory is tried first, then SupportFilePath.
        LstFile = Trim(RodSerial) & Mid(LstFile, Len(Trim(RodSerial)) + 1)

        If System.IO.File.Exists(LstFile) = False Then
            LstFile = SupportFilePath & LstFile
        End If

        If System.IO.File.Exists(LstFile) = False Then
            ErrMsg = "Detailed rod calibration (.LST) file not found!"
            Exit Sub
        End If

        ' The first line has to carry the untrimmed RodSerial in columns 6-13. The first 8
        ' characters of a longer serial are compared, and a mismatch aborts without loading.
        If RodNum = 1 And LoadedSerial1 <> RodSerial Then
            Fn1 = FreeFile()
            FileOpen(Fn1, LstFile, OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1)

            If EOF(Fn1) = False Then
                InLine = LineInput(Fn1)
                If Mid(InLine, 6, 8) <> RodSerial Then
                    ErrMsg = "Invalid rod calibration file!"
                    FileClose(Fn1)
                    Exit Sub
                End If
            End If

            Do While EOF(Fn1) = False
                InLine = LineInput(Fn1)
                Ndx = Val(Mid(InLine, 4, 4))


                ' Each data line holds an index in columns 4-7 and seven values, each 7 characters
                ' wide, at 11-character steps. The values are divided by 1000000 into slots
                ' Ndx..Ndx+6. Lines starting with RCL fill the L table, and all others fill the
                ' second table.
                If Left(InLine, 3) = "RCL" Then
                    ReDim Preserve Rod1(Ndx + 6)
                    Rod1(Ndx) = Val(Mid(InLine, 8, 7)) / 1000000
                    Rod1(Ndx + 1) = Val(Mid(InLine, 19, 7)) / 1000000
                    Rod1(Ndx + 2) = Val(Mid(InLine, 30, 7)) / 1000000
                    Rod1(Ndx + 3) = Val(Mid(InLine, 41, 7)) / 1000000
                    Rod1(Ndx + 4) = Val(Mid(InLine, 52, 7)) / 1000000
                    Rod1(Ndx + 5) = Val(Mid(InLine, 63, 7)) / 1000000
                    Rod1(Ndx + 6) = Val(Mid(InLine, 74, 7)) / 1000000
                Else
                    ReDim Preserve Rod2(Ndx + 6)
                    Rod2(Ndx) = Val(Mid(InLine, 8, 7)) / 1000000
                    Rod2(Ndx + 1) = Val(Mid(InLine, 19, 7)) / 1000000
                    Rod2(Ndx + 2) = Val(Mid(InLine, 30, 7)) / 1000000
                    Rod2(Ndx + 3) = Val(Mid(InLine, 41, 7)) / 1000000
                    Rod2(Ndx + 4) = Val(Mid(InLine, 52, 7)) / 1000000
                    Rod2(Ndx + 5) = Val(Mid(InLine, 63, 7)) / 1000000
                    Rod2(Ndx + 6) = Val(Mid(InLine, 74, 7)) / 1000000
                End If

            Loop

            FileClose(Fn1)
            ' The tables are stretched to 2000 entries after loading, so any RodUnit up to 2000
            ' indexes them. Unfilled slots read 0.
            ReDim Preserve Rod1(2000)
            ReDim Preserve Rod2(2000)

            LoadedSerial1 = RodSerial

        ElseIf RodNum = 2 And LoadedSerial2 <> RodSerial Then

            Fn1 = FreeFile()
            FileOpen(Fn1, LstFile, OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1)

            If EOF(Fn1) = False Then
                InLine = LineInput(Fn1)
                If Mid(InLine, 6, 8) <> RodSerial Then
                    ErrMsg = "Invalid rod calibration file!"
                    FileClose(Fn1)
                    Exit Sub
                End If
            End If

            Do While EOF(Fn1) = False
                InLine = LineInput(Fn1)
                Ndx = Val(Mid(InLine, 4, 4))


                If Left(InLine, 3) = "RCL" Then
                    ReDim Preserve Rod3(Ndx + 6)
                    Rod3(Ndx) = Val(Mid(InLine, 8, 7)) / 1000000
                    Rod3(Ndx + 1) = Val(Mid(InLine, 19, 7)) / 1000000
                    Rod3(Ndx + 2) = Val(Mid(InLine, 30, 7)) / 1000000
                    Rod3(Ndx + 3) = Val(Mid(InLine, 41, 7)) / 1000000
                    Rod3(Ndx + 4) = Val(Mid(InLine, 52, 7)) / 1000000
                    Rod3(Ndx + 5) = Val(Mid(InLine, 63, 7)) / 1000000
                    Rod3(Ndx + 6) = Val(Mid(InLine, 74, 7)) / 1000000
                Else
                    ReDim Preserve Rod4(Ndx + 6)
                    Rod4(Ndx) = Val(Mid(InLine, 8, 7)) / 1000000
                    Rod4(Ndx + 1) = Val(Mid(InLine, 19, 7)) / 1000000
                    Rod4(Ndx + 2) = Val(Mid(InLine, 30, 7)) / 1000000
                    Rod4(Ndx + 3) = Val(Mid(InLine, 41, 7)) / 1000000
                    Rod4(Ndx + 4) = Val(Mid(InLine, 52, 7)) / 1000000
                    Rod4(Ndx + 5) = Val(Mid(InLine, 63, 7)) / 1000000
                    Rod4(Ndx + 6) = Val(Mid(InLine, 74, 7)) / 1000000
                End If

            Loop

            FileClose(Fn1)
            ReDim Preserve Rod3(2000)
            ReDim Preserve Rod4(2000)

            LoadedSerial2 = RodSerial

        End If

        If RodNum = 1 And LoadedSerial1 <> "" Then

            ' Read scale L uses the RCL table, and any other scale uses the second one. Example: a
            ' table value of 1.5004 at RodUnit 300 gives 1.5004 - 1.5 + RodConst 0 = 0.0004.
            If RdScl = "L" Then
                RodCalCorr = Rod1(RodUnit) - RodUnit / 200 + RodConst
            Else
                RodCalCorr = Rod2(RodUnit) - RodUnit / 200 + RodConst
            End If

        ElseIf RodNum = 2 And LoadedSerial2 <> "" Then

            If RdScl = "L" Then
                RodCalCorr = Rod3(RodUnit) - RodUnit / 200 + RodConst
            Else
                RodCalCorr = Rod4(RodUnit) - RodUnit / 200 + RodConst
            End If
        Else
            RodCalCorr = 0
        End If
        ' A correction larger than 0.001 in size is discarded as 0, e.g. 0.0012 becomes 0.
        If Math.Abs(RodCalCorr) > 0.001 Then RodCalCorr = 0

        Exit Sub

GRExit:
        FileClose()
        ErrMsg = Err.Description

    End Sub

    Public Function ReversePath(ByRef PathString As String) As String

        ' reverses a string of positional data.
        ' This is used when reading the path from the abstract.
        ' Not only does this function reverse a string, it treats the string as a list
        ' of items, where each item in the list is separated by a space character.
        ' For example, the path "1234 4567 1245 5467" becomes "5467 1245 4567 1234"

        Dim Ndx As Short, Path() As String
        Dim TrimmedPath As String
        Dim ReversedPath As String

        ReversedPath = ""
        TrimmedPath = Trim(PathString)
        ' Splitting on single spaces means repeated spaces produce empty items, which come back as
        ' extra spaces. The result always ends with a trailing space, e.g. "1 2" becomes "2 1 ".
        Path = Split(TrimmedPath, " ")

        For Ndx = UBound(Path) To LBound(Path) Step -1
            ReversedPath = ReversedPath & Path(Ndx) & " "
        Next
        ReversePath = ReversedPath

    End Function

    Public Sub CheckForRodInst(ByRef arrBbk() As String, ByRef ErrMsg As String)

        ' Assume records in arrBbk are exactly the same as those read in and out of a .BBK file.
        Dim i As Integer
        Dim MoN As String = ""
        Dim dtObs As Date
        Dim strRec As String = ""
        Dim strErrMsg As String = ""
        Dim Msgs As String = ""

        On Error GoTo Restore_Err

        ErrMsg = ""

        ' Checks every *40* setup that names an instrument: the instrument against its calibration
        ' date, and both rods. Each distinct message is collected once, so repeated setups with
        ' the same missing rod report it a single time.
        For i = LBound(arrBbk) To UBound(arrBbk)
            If Mid(arrBbk(i), 8, 2) = "10" Then
                ' Save the century
                strCentury = Mid(arrBbk(i), 24, 2)
            ElseIf Mid(arrBbk(i), 8, 2) = "40" And Trim(Mid(arrBbk(i), 20, 8)) <> "" Then
                ' The century from the last *10* record (columns 24-25) is put in front of the
                ' yymmdd date before CnvDt2 converts it. A *40* before any *10* uses strCentury as
                ' left by an earlier call.
                MoN = strCentury & Mid(arrBbk(i), 11, 6)
                dtObs = CnvDt2(MoN)
                GetInstData(Mid(arrBbk(i), 20, 8), strRec, dtObs, strErrMsg)
                If strErrMsg <> "" And InStr(1, Msgs, strErrMsg) = 0 Then Msgs = Msgs & strErrMsg & vbCrLf

                GetRodData(Mid(arrBbk(i), 32, 8), 1, strRec, strErrMsg)
                If strErrMsg <> "" And InStr(1, Msgs, strErrMsg) = 0 Then Msgs = Msgs & strErrMsg & vbCrLf

                GetRodData(Mid(arrBbk(i), 43, 8), 2, strRec, strErrMsg)
                If strErrMsg <> "" And InStr(1, Msgs, strErrMsg) = 0 Then Msgs = Msgs & strErrMsg & vbCrLf

            End If
        Next i

        ' An empty result means every instrument and rod was found. Messages are separated by
        ' CrLf.
        ErrMsg = Msgs

        Exit Sub

Restore_Err:

        FileClose()
        ErrMsg = Err.Description & vbCrLf & ErrMsg

    End Sub

    Public Sub UpdateRunDate(ByRef ErrMsg As String)

        ' Open the backsight observation file, determine the dates on which
        ' levelling took place, and write the run dates into the *10* record.

        Dim i As Integer
        Dim strDate As String = "", strFileType As String = "", brr() As String, LatestDt As Date, EarliestDt As Date

        On Error GoTo UpdtRunErr

        ReDim brr(0)

        FTA(BbkObsFile, brr, strFileType, ErrMsg, False)

        If ErrMsg <> "" Then Exit Sub

        ' EarliestDt starts at today and LatestDt at the Date default. With no valid dates they
        ' stay that way and are written into the *10* record as such.
        EarliestDt = Today

        For i = LBound(brr) To UBound(brr)
            If Mid(brr(i), 8, 2) = "40" Then
                'Levelling record
                strDate = Mid(brr(i), 13, 2) & "/" & Mid(brr(i), 15, 2) & "/" & Mid(brr(i), 11, 2)
                If IsDate(strDate) = True Then
                    ' LatestDt tracks the latest date and EarliestDt the earliest. With no valid dates
                    ' they stay at 0001-01-01 and today.
                    If CDate(strDate) > LatestDt Then LatestDt = CDate(strDate)
                    If CDate(strDate) < EarliestDt Then EarliestDt = CDate(strDate)
                End If
            End If

            If Mid(brr(i), 8, 2) = "91" Then
                strDate = Mid(brr(i), 67, 2) & "/" & Mid(brr(i), 69, 2) & "/" & Mid(brr(i), 65, 2)
                If IsDate(strDate) = True Then
                    If CDate(strDate) > LatestDt Then LatestDt = CDate(strDate)
                    If CDate(strDate) < EarliestDt Then EarliestDt = CDate(strDate)
                End If
            End If
        Next i

        For i = LBound(brr) To UBound(brr)
            ' Only the first *10* record is updated: the earliest date goes to columns 24-31 and
            ' the latest to columns 32-39, both as yyyyMMdd.
            If Mid(brr(i), 7, 4) = "*10*" Then
                Mid(brr(i), 24, 8) = Format(EarliestDt, "yyyyMMdd")
                Mid(brr(i), 32, 8) = Format(LatestDt, "yyyyMMdd")
                Exit For
            End If
        Next i

        ' The whole array is written back over BbkObsFile through ATF.
        ATF(BbkObsFile, brr, strFileType, ErrMsg, 0)

        Exit Sub

UpdtRunErr:

        FileClose()
        ErrMsg = Err.Description & vbCrLf & ErrMsg

    End Sub

    Public Function LvlDh(ByRef FromBM As Short, ByRef ToBM As Short) As Double

        ' Compute the level difference between two bench marks.

        Dim bg As Double, eg As Double, dh1 As Double, dh2 As Double, LdTh As Double

        ' Gravity values are scaled down by 1000000, and the published heights come from DesEl. A
        ' mark with no gravity falls back to the plain height difference.
        bg = Val(Grav(FromBM)) / 1000000
        eg = Val(Grav(ToBM)) / 1000000
        dh1 = Val(DesEl(FromBM))
        dh2 = Val(DesEl(ToBM))

        ' if either bg or eg is zero conventional dh is used
        ' if both are determined then modified dh is used
        ' modified dh = (g average + k*gradient of gravity)*dh
        ' k = 4.24e-8 mgal/m

        If bg <= 0 Or eg <= 0 Then
            LvlDh = dh2 - dh1
        Else
            ' Example: heights 100 and 200 with both gravities 0.98 give LdTh = (0.98 +
            ' 8.48e-6)·200 - (0.98 + 4.24e-6)·100 = 98.001272. Dividing by the mean gravity 0.98
            ' gives about 100.0013.
            LdTh = (((eg) + 0.0000000424 * (dh2)) * (dh2)) - (((bg) + 0.0000000424 * (dh1)) * (dh1))
            LvlDh = LdTh / ((bg + eg) / 2)
        End If

    End Function

    Public Sub GetEndMarks(ByRef SSNStart As Short, ByRef SSNEnd As Short)

        'This subroutine finds two on-net bench marks that are at the greatest distance
        'apart in the .dsc description file and starts return the values of their
        'SSNs in SSNStart and SSNEnd

        Dim ld As Double, az1 As Double, Dist As Double
        Dim SSN As Short, SSN2 As Short, DistMx As Double

        SSNStart = 0
        SSNEnd = 0

        ' Every pair of marks with a positive LaR is measured with GeoInv, and the farthest pair
        ' wins. Because DistMx starts at 0 and the test is strictly greater, both results stay 0
        ' unless two distinct positioned marks exist.
        For SSN = LowSSN To CShort(HighSSN - 1)

            If SSN <= UBound(LaR) Then

                If LaR(SSN) > 0 Then

                    For SSN2 = LowSSN + 1 To HighSSN

                        If SSN2 <= UBound(LaR) Then

                            If LaR(SSN2) > 0 Then

                                GeoInv(LaR(SSN), LoR(SSN), LaR(SSN2), LoR(SSN2), ld, az1, Dist)


                                If Dist > DistMx Then
                                    SSNStart = SSN
                                    SSNEnd = SSN2
                                    DistMx = Dist
                                End If

                            End If

                        End If

                    Next SSN2

                End If

            End If

        Next SSN

    End Sub

    Public Sub AddGravToB6(ByRef B6File As String, ByRef ErrMsg As String)

        ' Adds the modeled gravity value and its sigma from the description
        ' file to the *31* records of the .B6 file.

        Dim LineArr() As String
        Dim strFileType As String = ""

        ' This local Grav hides the module's Grav array within this routine.
        Dim RecIdx As Integer, Grav As Double, RecType As String, SSN As Short
        Dim RecStat As Short

        ReDim LineArr(0)

        FTA(B6File, LineArr, strFileType, ErrMsg, False)

        If ErrMsg <> "" Then Exit Sub

        For RecIdx = LBound(LineArr) To UBound(LineArr)

            RecType = Left(LineArr(RecIdx), 3)

            ' Only lines starting with "31*" are changed. The SSN in columns 10-13 selects the
            ' description record that ReadRecord loads into Desc.
            If RecType = "31*" Then
                SSN = Val(Mid(LineArr(RecIdx), 10, 4))
                ReadRecord(DesFile, RecStat, SSN)
                If RecStat = 0 Then
                    Grav = Val(Desc.ModGrav) / 1000
                    ' A successfully read gravity above 900 after dividing by 1000 replaces
                    ' columns 20-35 with 10 characters of gravity and 6 of sigma. Example:
                    ' 980123.4 becomes "980.123400". Lower values leave the line unchanged.
                    If Grav > 900 Then LineArr(RecIdx) = Left(LineArr(RecIdx), 19) & Format(Grav, "000.000000") & Format(Desc.GravSigma, "00.000") & Mid(LineArr(RecIdx), 36)
                End If
            End If

        Next

        ATF(B6File, LineArr, strFileType, ErrMsg, 0)

    End Sub

    Public Function GetNumPids() As Short

        ' Determines the number of objects which has been assigned a PID.

        Dim i As Short, J As Short

        ' Counts SSNs 1 through HighSSN whose Pid is not empty. Slot 0 is never counted.
        For i = 1 To HighSSN

            If Pid(i) <> "" Then J += 1

        Next i

        GetNumPids = J

    End Function

    Public Sub GetExif()

    End Sub
End Module
