Imports System.Resources
Imports Microsoft.VisualBasic
Imports Newtonsoft.Json

Partial Module modTransLate
    ''' <summary>
    ''' Writes a B line: observer, recorder, SSN, its descriptor, then the optional start
    ''' temperature, wind and sun, then time, date, rod-on-mark and observation height.
    ''' </summary>
    Private Sub PrintBRec(ByVal F2 As Short, ByVal Obs As String, ByVal Rcdr As String, ByVal SSN As Short, ByVal StartTemp As Single, ByVal Wind As Short, ByVal Sun As Short, ByRef ObsTime As String, ByVal ObsDt As String, ByVal RodOnMk As Short, ByVal ObsHt As String, ByVal blnTemp As Boolean)
        Dim TSSN As String, Ndg As String

        ' Des is a shared array indexed by SSN. A null array or an SSN past its upper bound gives
        ' a blank descriptor instead of an index error. Longer descriptors are cut to 25
        ' characters so they end before column 42.
        If IsNothing(Des) Then
            Ndg = ""
        ElseIf UBound(Des, 1) < SSN Then
            Ndg = ""
        Else
            TSSN = Des(SSN)
            Ndg = Microsoft.VisualBasic.Left(TSSN, 25)
        End If


        Print(F2, "B " & Fmt3(Obs, 3))
        Print(F2, TAB(7), Fmt3(Rcdr, 3))
        Print(F2, TAB(11), Fmt(SSN, "###0"))
        Print(F2, TAB(16), Ndg)

        ' -99 is the "no temperature" sentinel, so that column stays blank.
        If StartTemp > -99 Then
            Print(F2, TAB(42), Fmt(StartTemp, "##0.0"))
        End If
        ' Wind of -1 means not recorded. Sun is written only together with Wind, so a Sun value
        ' with no Wind is dropped here.
        If Wind > -1 Then
            Print(F2, TAB(48), Fmt(Wind, "0"))
            Print(F2, TAB(50), Fmt(Sun, "0"))
        End If

        Print(F2, TAB(52), ObsTime)
        Print(F2, TAB(57), ObsDt)
        Print(F2, TAB(64), Fmt(RodOnMk, "0"))
        Print(F2, TAB(66), Fmt(ObsHt, "0.00"))
        ' With blnTemp set, the two probe heights from the defaults dialog are written and the
        ' line ends in "O". Otherwise the heights are omitted and the line ends in "P" at the same
        ' column 79.
        If blnTemp = True Then
            Print(F2, TAB(71), Fmt(dlglvldefaults.txtLProbeHt.Text, "0.0"))
            Print(F2, TAB(75), Fmt(dlglvldefaults.txtUProbeHt.Text, "0.0"))
            Print(F2, TAB(79), "O")
        Else
            Print(F2, TAB(79), "P")
        End If
        PrintLine(F2, "")
        ' ObsTime is ByRef and cleared after use, so a later B line cannot repeat this time unless
        ' the caller sets it again.
        ObsTime = ""
    End Sub

    ''' <summary>
    ''' Writes a C line: instrument code and serial from the dialog, time, date, the CShot value,
    ''' the dialog's cboColApp character, optional start temperature and the temperature scale.
    ''' </summary>
    Private Sub PrintCRec(ByRef F2 As Short, ByRef ObsTime As String, ByRef ObsDt As String, ByRef CShot As Double, ByRef StartTemp As Single, ByRef TempScale As String)
        Print(F2, "C " & Fmt(dlglvldefaults.txtInstCode.Text, "000"))
        Print(F2, TAB(7), Fmt3(dlglvldefaults.txtInstSerial.Text, 8))
        Print(F2, TAB(16), ObsTime)

        ' An 8-character date loses its first two characters, so "ABCDEFGH" becomes "CDEFGH".
        ' ObsDt is ByRef, so the caller's variable is shortened as well.
        If Len(ObsDt) = 8 Then
            ObsDt = Mid(ObsDt, 3)
        End If
        Print(F2, TAB(21), ObsDt)

        Print(F2, TAB(28), Fmt(CShot, "#0.000"))
        Print(F2, TAB(35), Fmt3(dlglvldefaults.cboColApp.Text, 1))
        ' Same -99 sentinel as in PrintBRec. The Val(CStr()) round trip gives the Single back as a
        ' Double before the comparison.
        If Val(CStr(StartTemp)) > -99 Then Print(F2, TAB(37), Fmt(StartTemp, "##0.0"))

        PrintLine(F2, TAB(43), Fmt3(TempScale, 1))
    End Sub

    ''' <summary>
    ''' Writes an E line that closes a section with its totals: setups, Timb, distance, elevation
    ''' difference and, optionally, mean probe temperatures, followed by the field-rejection flag
    ''' and rod-on-mark.
    ''' </summary>
    Private Sub PrintERec(ByVal F2 As Short, ByVal SSN As Short, ByVal EndTemp As Single, ByRef Wind As Short, ByRef Sun As Short, ByVal ObsTime As String, ByRef Setups As Short, ByRef Timb As Single, ByRef Dist As Single, ByRef ElDif As Double, ByVal blnTemp As Boolean, ByRef MnLTemp As Double, ByRef MnUTemp As Double, ByVal RodOnMk As Short, ByRef blnFieldRej As Boolean)
        Dim TSSN As String, Ndg As String

        If IsNothing(Des) Then
            Ndg = ""
        ElseIf UBound(Des, 1) < SSN Then
            Ndg = ""
        Else
            TSSN = Des(SSN)
            Ndg = Microsoft.VisualBasic.Left(TSSN, 25)
        End If

        Print(F2, "E")
        Print(F2, TAB(3), Fmt(SSN, "###0"))
        Print(F2, TAB(8), Ndg)

        ' Unlike PrintBRec, Wind and Sun are checked separately, so either can appear without the
        ' other.
        If EndTemp > -99 Then Print(F2, TAB(34), Fmt(EndTemp, "##0.0"))
        If Wind > -1 Then
            Print(F2, TAB(40), Format(Wind, "0"))
        End If
        If Sun > -1 Then
            Print(F2, TAB(42), Format(Sun, "0"))
        End If
        Print(F2, TAB(44), ObsTime)
        Print(F2, TAB(49), Fmt(Setups, "##0"))
        Print(F2, TAB(53), Fmt(Timb, "##0.0"))
        Print(F2, TAB(59), Fmt(Dist, "###0.0"))
        Print(F2, TAB(66), Fmt(ElDif, "###0.00000"))
        ' Mean probe temperatures need both temperature mode and at least one setup. With zero
        ' setups there is nothing to average, so the columns stay blank.
        If blnTemp = True And Setups > 0 Then
            Print(F2, TAB(77), Fmt(MnLTemp, "##0.0"))
            Print(F2, TAB(83), Fmt(MnUTemp, "##0.0"))
        End If

        ' "F" at column 89 marks a field rejection. Without it the column stays blank and the
        ' rod-on-mark digit still follows at column 91.
        If blnFieldRej = True Then
            Print(F2, TAB(89), "F")
        End If
        PrintLine(F2, TAB(91), Fmt(RodOnMk, "0"))

        ' resets
        Setups = 0
        MnLTemp = 0
        MnUTemp = 0
        Timb = 0
        Dist = 0
        ElDif = 0
        ' Wind and Sun return to the -1 sentinel, so the next E line omits them unless the caller
        ' records new values.
        Wind = -1
        Sun = -1
        blnFieldRej = False

    End Sub

    Public Sub PrintIRec(ByVal F2 As Short, ByVal ObsHt As String, ByVal TempScale As String)
        Print(F2, "I " & Fmt(dlglvldefaults.txtInstCode.Text, "000"))
        Print(F2, TAB(7), Fmt3(dlglvldefaults.txtInstSerial.Text, 8))

        Print(F2, TAB(16), Fmt(dlglvldefaults.txtStadiaF.Text, "000"))
        Print(F2, TAB(20), Fmt3(dlglvldefaults.cboStadiaCode.Text, 1))
        Print(F2, TAB(22), Fmt(dlglvldefaults.txtRod1Code.Text, "000"))
        Print(F2, TAB(26), Fmt3(dlglvldefaults.txtRod1Serial.Text, 8))
        ' Val gives 0 for blank or non-numeric text, so a rod constant is written only when it
        ' parses to a positive number.
        If Val(dlglvldefaults.txtRod1Const.Text) > 0 Then Print(F2, TAB(35), Fmt(dlglvldefaults.txtRod1Const.Text, "000.00"))

        ' The second rod's code and serial appear only if a serial was entered. Its constant is
        ' tested on its own at the next If, so it can print even when the serial is blank.
        If Trim(dlglvldefaults.txtRod2Serial.Text) <> "" Then
            Print(F2, TAB(42), Fmt(dlglvldefaults.txtRod2Code.Text, "000"))
            Print(F2, TAB(46), Fmt3(dlglvldefaults.txtRod2Serial.Text, 8))
        End If

        If Val(dlglvldefaults.txtRod2Const.Text) > 0 Then Print(F2, TAB(55), Fmt(dlglvldefaults.txtRod2Const.Text, "000.00"))
        Print(F2, TAB(62), Fmt3(dlglvldefaults.cboUnits.Text, 2))
        Print(F2, TAB(65), Fmt(ObsHt, "0.00"))
        Print(F2, TAB(70), Fmt3(TempScale, 1))
        Print(F2, TAB(72), Fmt3(dlglvldefaults.cboTimeZone.Text, 1))
        Print(F2, TAB(74), dlglvldefaults.txtOrder.Text)
        PrintLine(F2, TAB(76), dlglvldefaults.txtClass.Text)

    End Sub

    ''' <summary>
    ''' An N line is "N " followed by the note text unchanged, with no width limit.
    ''' </summary>
    Public Sub PrintNRec(ByVal F2 As Short, ByVal strNote As String)
        PrintLine(F2, "N " & strNote)
    End Sub

    Public Sub PrintRRec(ByVal F2 As Short, ByVal strObs As String, ByVal strRec As String, ByVal SSNTBM As Integer,
                          ByVal strTempC As String, ByVal strWind As String, ByVal strSun As String,
                          ByVal dtObs As Date, ByVal strRod As String, ByVal HI As Single,
                         ByVal LProbeHt As Single, ByVal UProbeHt As Single, ByVal strPO As String)

        ' Date and time both come from the same Date value. The time is 24-hour, so 2:05:09 PM
        ' becomes "14:05:09".
        Dim strDate As String = Format(dtObs, "MM-dd-yyyy")
        Dim strTime As String = Format(dtObs, "HH:mm:ss")

        ' R fields are joined by single spaces rather than placed at columns, so each field's
        ' position depends on the widths Fmt and Fmt3 return.
        Print(F2, "R " & Fmt3(strObs, 3))
        Print(F2, " " & Fmt3(strRec, 3))
        Print(F2, " " & Fmt(SSNTBM, "0000"))
        Print(F2, " " & Fmt(strTempC, "###.#"))
        Print(F2, " " & Fmt3(strWind, 1))
        Print(F2, " " & Fmt3(strSun, 1))
        Print(F2, " " & strTime)
        Print(F2, " " & strDate)
        Print(F2, " " & Fmt3(strRod, 1))
        Print(F2, " " & Fmt(HI, "##.#"))
        Print(F2, " " & Fmt(LProbeHt, "#.#"))
        Print(F2, " " & Fmt(UProbeHt, "#.#"))
        PrintLine(F2, " " & strPO)

    End Sub

    ''' <summary>
    ''' Writes an S line for one setup: backsight and foresight scale, count, error and distance,
    ''' then optional probe temperatures, times and high-scale readings.
    ''' </summary>
    Private Sub PrintSRec(ByVal F2 As Short, ByVal Setup As Short, ByVal BkScale As Double, ByVal BkNum As Short, ByRef BkErr As Single, ByVal BkDist As Single, ByVal FdScale As Double, ByVal FdNum As Short, ByRef FdErr As Single, ByVal FdDist As Single, ByRef LTemp As Single, ByRef UTemp As Single, ByVal BkHiScale As Double, ByVal FdHiScale As Double, ByVal BsTime As String, ByVal FsTime As String)
        Print(F2, "S")
        Print(F2, TAB(2), Fmt(Setup, "##0"))
        If BkScale < 0 Then Print(F2, "-")
        ' A negative scale prints its "-" right after the setup number and then the absolute value
        ' at column 6. For example, -1.23456 gives "-" followed by "1.23456" at column 6.
        Print(F2, TAB(6), Fmt(System.Math.Abs(BkScale), "0.00000"))
        Print(F2, TAB(14), Fmt(BkNum, "#0"))
        ' 07/02/02 (changed 9.99 to 9.98)
        If BkErr < 9.98 Then Print(F2, TAB(17), Fmt(BkErr, "0.00"))
        ' An error of 9.98 or more leaves its column blank, but the distance is always written.
        Print(F2, TAB(22), Fmt(BkDist, "#0.00"))
        If FdScale < 0 Then Print(F2, "-")
        Print(F2, TAB(28), Fmt(System.Math.Abs(FdScale), "0.00000"))
        Print(F2, TAB(36), Fmt(FdNum, "#0"))
        ' 07/02/02 (changed 9.99 to 9.98)
        If FdErr < 9.98 Then Print(F2, TAB(39), Fmt(FdErr, "0.00"))
        Print(F2, TAB(44), Fmt(FdDist, "#0.00"))
        ' Temperatures print only when both are present. They are then reset to -99 through ByRef,
        ' so each pair appears on just one S line.
        If LTemp <> -99 And UTemp <> -99 Then
            Print(F2, TAB(50), Fmt(LTemp, "##0.0"))
            Print(F2, TAB(56), Fmt(UTemp, "##0.0"))
            LTemp = -99
            UTemp = -99
        End If
        If BsTime <> "" Then Print(F2, TAB(62), BsTime)
        If FsTime <> "" Then Print(F2, TAB(71), FsTime)
        ' High-scale readings are written only when positive, so zero and negative values leave
        ' columns 78 and 86 blank.
        If BkHiScale > 0 Then Print(F2, TAB(78), Fmt(BkHiScale, "0.00000"))
        If FdHiScale > 0 Then Print(F2, TAB(86), Fmt(FdHiScale, "0.00000"))
        PrintLine(F2, "")
        ' Both errors are zeroed through ByRef after they are written, even when they were left
        ' blank.
        BkErr = 0
        FdErr = 0
    End Sub

    ''' <summary>
    ''' Writes a T line with two instrument blocks, labelled A and B. Each block holds a code,
    ''' serial, angular resolution, target set number and target separation, and the separation is
    ''' shown with up to five decimals.
    ''' </summary>
    Private Sub PrintTRec(ByVal F2 As Short, ByVal intInstBBCodeA As Integer, ByVal strInstSerialA As String, ByVal strAngResA As String, ByVal intTargSetNumA As Integer, ByVal dblTargSepA As Double, ByVal intInstBBCodeB As Integer, ByVal strInstSerialB As String, ByVal strAngResB As String, ByVal intTargSetNumB As Integer, ByVal dblTargSepB As Double)
        Print(F2, "T A ")
        Print(F2, Fmt(intInstBBCodeA, "###"))
        Print(F2, " " & Fmt3(strInstSerialA, 8))
        Print(F2, " " & Fmt3(strAngResA, 4))
        Print(F2, " " & Fmt(intTargSetNumA, "###"))
        Print(F2, " " & Fmt(dblTargSepA, "0.#####"))
        Print(F2, " B ")
        Print(F2, Fmt(intInstBBCodeB, "###"))
        Print(F2, " " & Fmt3(strInstSerialB, 8))
        Print(F2, " " & Fmt3(strAngResB, 4))
        Print(F2, " " & Fmt(intTargSetNumB, "###"))
        PrintLine(F2, " " & Fmt(dblTargSepB, "0.#####"))

    End Sub

    ''' <summary>
    ''' Writes an X line, a space-separated summary of one section. Unlike PrintERec, it receives
    ''' every value ready-made and resets nothing in the caller.
    ''' </summary>
    Public Sub PrintXRec(ByVal F2 As Short, ByVal EndSSN As Integer, ByVal strEndDesig As String, ByVal strTemp As String, ByVal strWind As String, ByVal strSun As String, ByVal strTime As String, ByVal intSetups As Integer, ByVal sngStadiaImb As Single, ByVal sngStadiaDist As Single, ByVal dblElevDiff As Double, ByVal sngLowerProbeTemp As Single, ByVal sngUpperProbeTemp As Single, ByVal strFieldRej As String, ByVal intRodOnMk As Integer, ByVal sngMiddleProbeTemp As Single)
        Print(F2, "X ")
        Print(F2, Fmt(EndSSN, "####"))                                      'end SSN
        Print(F2, " " & Fmt3(strEndDesig, 25))                       'end descriptor
        Print(F2, " " & Fmt3(strTemp, 5))                            'argument of temp
        Print(F2, " " & Fmt3(strWind, 1))                            'wind
        Print(F2, " " & Fmt3(strSun, 1))                             'sunny or cloudy
        Print(F2, " " & Fmt3(strTime, 4))                            'start time
        Print(F2, " " & Fmt(intSetups, "###"))                                'number of setups
        Print(F2, " " & Fmt(sngStadiaImb, "###.#"))                          'stadia imbalance
        Print(F2, " " & Fmt(sngStadiaDist, "###.#"))                         'stadia distance
        Print(F2, " " & Fmt(dblElevDiff, "###0.00000"))                      'net elevation difference
        Print(F2, " " & Fmt(sngLowerProbeTemp, "##0.0"))                     'lower probe temp max
        Print(F2, " " & Fmt(sngUpperProbeTemp, "##0.0"))                     'upper probe temp max
        Print(F2, " " & Fmt3(strFieldRej, 1))                        'field rejection code
        Print(F2, " " & Fmt(intRodOnMk, "#"))                                'rodonmark rejection code
        PrintLine(F2, " " & Fmt(sngMiddleProbeTemp, "##0.0"))                'middle probe temperature airpath
    End Sub

    ''' <summary>
    ''' Writes a Z line for one setup side. The setup number follows "Z" with no space, and the
    ''' zenith angle strings are written exactly as given, with no width limit.
    ''' </summary>
    Private Sub PrintZRec(ByVal F2 As Short, ByVal intSetNum As Integer, ByVal strSide As String, ByVal strBSID As String, ByVal strBSScope As String, ByVal strBSTime As String, ByVal strBSZen As String, ByVal strFSID As String, ByVal strFSScope As String, ByVal strFSTime As String, ByVal StrFSZen As String)
        Print(F2, "Z")
        Print(F2, Fmt(intSetNum, "##0"))                            'setup number
        Print(F2, " " & Fmt3(strSide, 1))                    'R or L
        Print(F2, " " & Fmt3(strBSID, 1))                    'BS ID
        Print(F2, " " & Fmt3(strBSScope, 1))                 'BS scope
        Print(F2, " " & Fmt3(strBSTime, 6))                  'BS time
        Print(F2, " " & strBSZen)                    'BS zen angle
        Print(F2, " " & Fmt3(strFSID, 1))                    'FS ID
        Print(F2, " " & Fmt3(strFSScope, 1))                 'FS scope
        Print(F2, " " & Fmt3(strFSTime, 6))                  'FS time
        PrintLine(F2, " " & (StrFSZen))                      'FS zen angle
    End Sub
End Module
