' Works out the corrected height difference and distance of one leveling section between the
' points FromPt and ToPt. It starts from the records listed under FromPt in arrBbkNdx. Type 40
' records choose the instrument and rod slot, and type 41/42 records that run between the two
' points are corrected for rod scale, rod temperature and refraction. Each corrected companion 43
' record is appended to 43Records.tmp, and one report line per observation is built in tt.
' HalprnLandscape then reduces those lines, and the results carry Elev, AccDist and AccFB from
' FromPt to ToPt, so FromPt must already have those values. The section is then written to
' AbsFile, checked against closure tolerance, checked for both running directions, and compared
' with the geodetic inverse distance from LatLon.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Globalization
Imports System.Data.SqlClient
Imports System.Management
Imports Microsoft.VisualBasic.ApplicationServices
Imports VB = Microsoft.VisualBasic
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' FromPt and ToPt index the per-point arrays (Pid, Des, Elev, LatLon, arrBbkNdx).
    ''' arrBbkNdx(FromPt) holds the space-separated indexes into arrBbkRecs where runs from that
    ''' point start. ElDif and Dist return the section's height difference and distance, and ErrMsg
    ''' returns a message when a point has no position.
    ''' </summary>
    Private Sub GetSectionInfoLandscape(ByRef LevLine As Short, ByRef FromPt As Short, ByRef ToPt As Short, ByRef ElDif As Single, ByRef Dist As Single, ByRef Segment As Short, ByRef ErrMsg As String, ByRef SectNum As Short, ByRef InSectNum() As Short, ByRef arrBbkRecs() As String, ByRef arrBbkNdx() As String, ByRef SpurLevel() As Short, ByRef SpurCode() As String)

        ' Any runtime error jumps to ErrorHandler, which closes the open file numbers, shows
        ' ErrMsg with the error text and logs it through SaveErrorInfo.
        On Error GoTo ErrorHandler

        Dim Backsites As Short
        Dim BI As Short
        Dim BIR As Short
        Dim BI_Bkrec As Short
        Dim dblMBS As Double
        Dim sngFB As Single
        Dim e1 As Double
        Dim ErrFile1 As Short
        Dim ForSites As Short
        Dim Inter() As String
        Dim j As Short
        Dim r As Short
        Dim StartCount As Short
        Dim intRecType As Short
        Dim LBC As Boolean
        Dim LBR As Boolean
        Dim tmpString As String = ""
        Dim tt(21) As String
        Dim ZeroCorr As Double
        Dim strLatLon As String
        Dim strInfo As String = ""

        Dim strRefFlag As String = ""
        Dim Temp1 As Double
        Dim Temp2 As Double
        Dim sngRodTemp As Single
        Dim datRunDate As DateTime

        Dim BotProbeHt As Double
        Dim TopProbeHt As Double
        Dim refcor As Double

        Dim SR As Single
        Dim ObsDist As Single
        Dim BRR As Single
        Dim RScale As Single
        Dim De As Single
        Dim ec As Single
        Dim strRodCorr As String = ""

        Dim dblDirectDistance As Double
        Dim dblAz As Double
        Dim dblAZr As Double
        Dim dblStartLat As Double
        Dim dblStartLon As Double
        Dim dblEndLat As Double
        Dim dblEndLon As Double

        Dim AbsFileNum As Short
        Dim Rec43FileNum As Short
        Dim ErrFileNum As Short
        Dim strRefCorr As String = ""
        Dim strMBSfromBKrec As String = ""
        Dim RecordCount As Short

        ' The earliest date starts far in the future and the latest far in the past, so the first
        ' matched observation's date replaces both through the < and > tests below.
        arrERunDt(SectNum) = "01/01/2100"
        arrLRunDt(SectNum) = "01/01/1800"

        ' A zero from point returns zero height difference and distance before any file is opened.
        If FromPt = 0 Then
            ElDif = 0
            Dist = 0
            Exit Sub
        End If

        If ToPt = 0 Then
            MsgBox("Error - bad to point SSN!")
            Exit Sub
        End If

        ' tt(1) is a separator and tt(2)/tt(3) are the from and to headers, 5 + 7 + 31 = 43
        ' characters each. tt(4) to tt(20) are blanked to the same 43 characters, so every
        ' observation is appended after column 43 of a line. tt(0) holds the record being read and
        ' tt(21) its 43 companion.
        tt(1) = "--  --  --  --  --  --  --  --  --  --  --  --  --  --  --  --  --  --  --  --  --  --  --  --  --  --  --  --  --  --  --"
        tt(2) = Fmt(FromPt, "0000 ") & Fmt3(Pid(FromPt), 7) & Fmt3(Des(FromPt), 31)
        tt(3) = Fmt(ToPt, "0000 ") & Fmt3(Pid(ToPt), 7) & Fmt3(Des(ToPt), 31)
        BI = 4
        Do Until BI > 20
            tt(BI) = Space(43)
            BI = BI + 1
        Loop

        Dist = 99.999

        ' FreeFile returns the lowest unused number, so it must be called again after each
        ' FileOpen to give the three files distinct numbers.
        AbsFileNum = FreeFile()
        FileOpen(AbsFileNum, AbsFile, OpenMode.Append, OpenAccess.Write, OpenShare.Shared)

        Rec43FileNum = FreeFile()
        FileOpen(Rec43FileNum, gblAppDataFolder & "43Records.tmp", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
        ErrFileNum = FreeFile()
        FileOpen(ErrFileNum, ErrFile, OpenMode.Append, OpenAccess.Write, OpenShare.Shared)

        RecordCount = 1

        ' When FromPt lies beyond the index array, no runs start there. The files are closed and
        ' the routine leaves with Dist at 99.999 and ElDif unchanged.
        If FromPt > UBound(arrBbkNdx) Then
            ErrMsg = "Unable to connect network - possible missing sections." & vbCrLf & "Run 'Create Running List (.rlst) File' to list connections."
            FileClose(AbsFileNum, Rec43FileNum, ErrFileNum)
            Exit Sub
        End If

        'Find the records that start at FromPt
        Inter = Split(arrBbkNdx(FromPt), " ")

        'how many records start at FromPt
        StartCount = UBound(Inter)
        ' Element 0 of the split is skipped. For example, " 12 57" splits into "", "12", "57",
        ' giving StartCount 2 and start indexes 12 and 57.
        j = 1

        ' Each start index opens a scan that runs forward through arrBbkRecs until it reaches a
        ' different type 40 record or the end of the array.
        Do Until j > StartCount
            r = CShort(Val(Inter(j)))

            Do Until r > UBound(arrBbkRecs)
                tt(0) = arrBbkRecs(r)
                ' Columns 8-9 of each record give its type.
                intRecType = CShort(Val(Mid(tt(0), 8, 2)))

                Select Case intRecType
                    Case 40
                        ' Columns 11-16 hold YYMMDD. The string is converted to a date under the
                        ' invariant culture, month first.
                        datRunDate = DateTime.Parse(Mid(tt(0), 13, 2) & "/" & Mid(tt(0), 15, 2) & "/" & Mid(tt(0), 11, 2), CultureInfo.InvariantCulture)
                        ' The type 40 record at the start index belongs to this run; any later
                        ' type 40 record begins another run, so the scan stops there.
                        If r <> Val(Inter(j)) Then
                            Exit Do
                        End If
                        ' Up to 20 slots pair an instrument serial (cols 20-27) with two rod
                        ' serials (cols 32-39, 43-50). A full match reuses the slot; the first
                        ' empty slot takes the new combination's codes and serials. If all 20
                        ' slots are filled without a match, BIR keeps its previous value.
                        BI = 1
                        'Determine the instrument and rods being used.
                        Do
                            If IntSerial(BI) = Mid(tt(0), 20, 8) And _
                            RodOneSerial(BI) = Mid(tt(0), 32, 8) And _
                            RodTwoSerial(BI) = Mid(tt(0), 43, 8) Then
                                BIR = BI
                                Exit Do
                            ElseIf Trim(IntSerial(BI)) = "" Then
                                BIR = BI
                                IntCode(BIR) = Mid(tt(0), 17, 3)
                                IntSerial(BIR) = Mid(tt(0), 20, 8)
                                RodOneCode(BIR) = Mid(tt(0), 29, 3)
                                RodOneSerial(BIR) = Mid(tt(0), 32, 8)
                                RodTwoCode(BIR) = Mid(tt(0), 40, 3)
                                RodTwoSerial(BIR) = Mid(tt(0), 43, 8)
                                Exit Do
                            End If
                            BI = BI + 1
                        Loop Until BI > 20

                        ' Rod data is looked up only when the record carries a rod-one serial. A
                        ' blank stored serial is written to the error file with the record from
                        ' column 7 on.
                        If Trim(Mid(arrBbkRecs(r), 32, 8)) = "" Then
                        Else
                            If Trim(RodOneSerial(BIR)) = "" Then
                                PrintLine(ErrFileNum, "Rod serial number not found!")
                                PrintLine(ErrFileNum, "----> " & Mid(tt(0), 7))
                            ElseIf Trim(RodTwoSerial(BIR)) = "" Then
                                PrintLine(ErrFileNum, "Rod serial number not found!")
                                PrintLine(ErrFileNum, "----> " & Mid(tt(0), 7))
                            Else
                                ' ErrMsg is cleared after each rod lookup, so a lookup message
                                ' does not carry into later messages from this routine.
                                If BIR <> BI_Bkrec Then GetRodData(RodOneSerial(BIR), 1, strInfo, ErrMsg) : ErrMsg = ""
                                If BIR <> BI_Bkrec Then GetRodData(RodTwoSerial(BIR), 2, strInfo, ErrMsg) : ErrMsg = ""
                            End If
                        End If

                        ' Rod code 316 marks rods read in "HC" units, which sets RodFactor to 200
                        ' rod units per meter instead of 100.
                        If RodOneCode(BIR) = "316" Then
                            RodUnits(1) = "HC"
                        End If

                        If RodTwoCode(BIR) = "316" Then
                            RodUnits(2) = "HC"
                        End If

                        If RodUnits(1) = "HC" Then
                            RodFactor = 200
                        Else
                            RodFactor = 100
                        End If

                        ' The probe heights in cols 57-59 and 54-56 are divided by 100, so "150"
                        ' becomes 1.5.
                        BotProbeHt = Val(Mid(tt(0), 57, 3)) / 100
                        TopProbeHt = Val(Mid(tt(0), 54, 3)) / 100

                        'Grab the instrument stadia constant based on the serial number:
                        If StadiaFactor(BIR) = 0 Then
                            GetInstData(IntSerial(BIR), tt(0), datRunDate, ErrMsg)
                            StadiaFactor(BIR) = Val(Mid(tt(0), 78, 3))
                            ErrMsg = ""

                            If StadiaFactor(BIR) = 0 Then StadiaFactor(BIR) = 100
                        End If

                    Case 41, 42
                        ' The record after a 41 or 42 record may be its 43 companion. tmpString is
                        ' cleared once used so a 43 record is not applied twice. strRefCorr,
                        ' strMBSfromBKrec and refcor are cleared when no 43 follows.
                        If r < UBound(arrBbkRecs) Then tmpString = arrBbkRecs(r + 1)
                        ' The 43 record supplies the stored refraction correction in cols 29-35
                        ' and the MBS value in cols 72-80.
                        If Mid(tmpString, 8, 2) = "43" Then
                            tt(21) = tmpString
                            tmpString = ""
                            strRefCorr = Mid(tt(21), 29, 7)
                            strMBSfromBKrec = Mid(tt(21), 72, 9)
                        Else
                            tt(21) = ""
                            strRefCorr = ""
                            strMBSfromBKrec = ""
                            refcor = 0
                        End If

                        datRunDate = DateTime.Parse(Mid(tt(0), 13, 2) & "/" & Mid(tt(0), 15, 2) & "/" & Mid(tt(0), 11, 2), CultureInfo.InvariantCulture)

                        If intRecType = 41 Then
                            ' Rod temperature is the mean of the two 4-character readings in cols
                            ' 35-42, converted when col 34 is "F". For example, 68 and 72 give 70,
                            ' which becomes 21.1. A 42 record keeps the last computed temperature.
                            sngRodTemp = CSng((Val(Mid(tt(0), 35, 4)) + Val(Mid(tt(0), 39, 4))) / 2)
                            If Mid(tt(0), 34, 1) = "F" Then sngRodTemp = (sngRodTemp - 32) * 5 / 9
                        End If

                        ' Forward running: the record goes from FromPt to ToPt (cols 17-20, 21-24)
                        ' and its 43 flag in col 36 is neither "F" nor "O". With no 43 record,
                        ' tt(21) is empty and the flag test passes.
                        If Val(Mid(tt(0), 17, 4)) = FromPt And Val(Mid(tt(0), 21, 4)) = ToPt And _
                        Mid(tt(21), 36, 1) <> "F" And Mid(tt(21), 36, 1) <> "O" Then

                            RecordCount = RecordCount + 1
                            ForSites = ForSites + 1

                            ' The section's earliest and latest run dates widen to include this
                            ' observation.
                            If datRunDate < arrERunDt(SectNum) Then arrERunDt(SectNum) = datRunDate
                            If datRunDate > arrLRunDt(SectNum) Then arrLRunDt(SectNum) = datRunDate

                            ' The user is prompted only when the slot still has no stadia factor
                            ' and the record has stadia readings in cols 49-58.
                            If StadiaFactor(BIR) = 0 And Val(Mid(tt(0), 49, 10)) > 0 Then
                                StadiaFactor(BIR) = CSng(Val(InputBox("Stadia factor of inst?", My.Application.Info.Title, "100")))
                            End If

                            If RodFactor = 0 Then
                                RodFactor = CSng(Val(InputBox("No. Rod units/meter?", My.Application.Info.Title, "100")))
                            End If

                            ' Each stadia reading is four digits plus a tenths digit. For example,
                            ' "0123""4" and "0120""6" give 123.4 + 120.6 = 244.0. With type "F"
                            ' and factors 100/100 this gives ObsDist 0.244, and "H" doubles it.
                            ' With no stadia, cols 61-65 give the distance directly.
                            SR = Val(Mid(tt(0), 49, 4)) + Val(Mid(tt(0), 53, 1)) / 10 + _
                            Val(Mid(tt(0), 54, 4)) + Val(Mid(tt(0), 58, 1)) / 10

                            If SR > 0 Then
                                If Mid(tt(0), 48, 1) = "F" Then
                                    ObsDist = SR * StadiaFactor(BIR) / RodFactor / 1000
                                ElseIf Mid(tt(0), 48, 1) = "H" Then
                                    ObsDist = SR * 2 * StadiaFactor(BIR) / RodFactor / 1000
                                End If
                            Else
                                ObsDist = Val(Mid(tt(0), 61, 5))
                            End If

                            BRR = Val(Mid(tt(0), 68, 10))   'LCS
                            ' RScale averages the two rods' scale values and divides by 1000. The
                            ' thermal term ec scales BRR by the temperature's offset from the mean
                            ' standard temperature and by the mean expansion coefficient divided
                            ' by 10000. For example, 25 against 20, BRR 1.5 and coefficients 1
                            ' give 5 × 1.5 × 0.0001 = 0.00075.
                            RScale = (RodScale(1) + RodScale(2)) / 2000

                            De = BRR * RScale
                            ec = (sngRodTemp - (RodStanTemp(1) + RodStanTemp(2)) / 2) * BRR * _
                                             ((RodCOE(1) + RodCOE(2)) / 20000)

                            ' Only 41 records carry probe temperatures, upper in cols 45-49 and
                            ' lower in cols 50-54. A blank field is logged and the temperature
                            ' from an earlier record is kept.
                            If intRecType = 41 Then
                                If Trim(Mid(tt(21), 45, 5)) = "" Then
                                    PrintLine(ErrFileNum, "Upper probe temperature not found in Col 45-49.")
                                    PrintLine(ErrFileNum, "----> " & Mid(tt(21), 7))
                                Else
                                    Temp1 = Val(Mid(tt(21), 45, 5))
                                End If
                                If Trim(Mid(tt(21), 50, 5)) = "" Then
                                    PrintLine(ErrFileNum, "Lower probe temperature not found in Col 50-54.")
                                    PrintLine(ErrFileNum, "----> " & Mid(tt(21), 7))
                                Else
                                    Temp2 = Val(Mid(tt(21), 50, 5))
                                End If

                                'Unit F=Fahrenheit
                                If Mid(tt(21), 44, 1) = "F" Then
                                    Temp2 = FtoC(Temp2)
                                    Temp1 = FtoC(Temp1)
                                End If

                                ' e1 is the mid-section elevation, half the reading above FromPt.
                                ' The backward branch subtracts the half instead, because its
                                ' reading runs from ToPt.
                                e1 = Elev(FromPt) + BRR / 2

                                ' Without an MBS value, the 43 record's stored correction in
                                ' thousandths becomes refcor. With one, refrac computes refcor,
                                ' and strRefCorr is filled so the correction counts as present
                                ' below.
                                If Trim(strMBSfromBKrec) = "" Then
                                    'If there is no MBS in the 43 rec,
                                    dblMBS = 0
                                    If Trim(strRefCorr) <> "" Then refcor = Val(strRefCorr) / 1000
                                Else
                                    dblMBS = Val(strMBSfromBKrec)

                                    refrac(BotProbeHt, Temp2, TopProbeHt, Temp1, dblMBS, e1, refcor)
                                    strRefCorr = Format(refcor, "")
                                End If
                            End If

                            ' A present correction is written back in thousandths, seven wide, for
                            ' cols 29-35. A missing one leaves seven spaces, marks the report line
                            ' with "@" and clears booRefCor.
                            If Trim(strRefCorr) <> "" Then
                                strRefCorr = Fmt(refcor * 1000, "##0.000")
                                strRefCorr = Fmt3(strRefCorr, 7)
                                strRefFlag = " "
                            Else
                                strRefCorr = Space(7)
                                strRefFlag = "@"
                                booRefCor = False
                            End If

                            ' For 316 rods the 43 record's own rod correction in cols 37-43 is
                            ' kept. Otherwise (De + ec) × 1000 is formatted seven wide.
                            If RodOneCode(BIR) = "316" Then
                                strRodCorr = Mid(tt(21), 37, 7)
                            Else
                                strRodCorr = Fmt(((De + ec) * 1000), "##0.000")
                                strRodCorr = Fmt3(strRodCorr, 7)
                            End If

                            ' The 43 record is rebuilt as cols 1-28, the refraction field, the col
                            ' 36 flag, the rod correction field, then everything from col 44.
                            tt(21) = Strings.Left(tt(21), 28) & strRefCorr & Mid(tt(21), 36, 1) & strRodCorr & Mid(tt(21), 44)

                            ' When rod corrections are off, the rod field is blanked and the
                            ' record is cut to 36 + 7 + 17 = 60 characters.
                            If booRodCor = False And RodOneCode(BIR) <> "316" Then
                                tt(21) = Strings.Left(tt(21), 36) & Space(7) & Mid(tt(21), 44, 17)
                            End If

                            ' For a 42 observation only the first 28 columns of its 43 record are
                            ' written.
                            If intRecType = 41 Then
                                PrintLine(Rec43FileNum, tt(21))
                            Else
                                PrintLine(Rec43FileNum, Strings.Left(tt(21), 28))
                            End If

                            ' 316 rods add their stored correction, read in thousandths. Other
                            ' rods add the computed scale and thermal corrections only when
                            ' booRodCor is on; refcor is added in every case.
                            If RodOneCode(BIR) = "316" Then
                                BRR = BRR + Val(strRodCorr) / 1000
                            ElseIf booRodCor Then
                                ZeroCorr = 0
                                BRR = BRR + ec + De + ZeroCorr
                            End If

                            BRR = BRR + refcor

                            'Year
                            If Val(strCentury) >= 18 And Val(strCentury) <= 20 Then
                                tt(RecordCount) = tt(RecordCount) & strCentury
                            ElseIf Val(Mid(tt(0), 11, 2)) > 50 Then
                                tt(RecordCount) = tt(RecordCount) & "19"
                            Else
                                tt(RecordCount) = tt(RecordCount) & "20"
                            End If

                            ' The appended text puts the direction letter in column 59: 43 + 2
                            ' century + 6 date + 1 space + 5 time + 1 space = 58, and the letter
                            ' follows.
                            tt(RecordCount) = tt(RecordCount) & Mid(tt(0), 11, 6) & " "

                            'time
                            tt(RecordCount) = tt(RecordCount) & Mid(tt(0), 26, 2) & ":"
                            tt(RecordCount) = tt(RecordCount) & Mid(tt(0), 28, 2)

                            tt(RecordCount) = tt(RecordCount) & " " & "F" & " "
                            tt(RecordCount) = tt(RecordCount) & Fmt(sngRodTemp, "##0.0 ")
                            tt(RecordCount) = tt(RecordCount) & Fmt(ObsDist, "#0.000 ")
                            tt(RecordCount) = tt(RecordCount) & Fmt(BRR, "###0.00000")

                            ' "*" marks lines whose rod correction was not applied.
                            If booRodCor Or RodOneCode(BIR) = "316" Then
                                tt(RecordCount) = tt(RecordCount) & "   "
                            Else
                                tt(RecordCount) = tt(RecordCount) & "  *"
                            End If

                            tt(RecordCount) = tt(RecordCount) & strRefFlag & " "
                            ' Thirty spaces separate the slot number and spur code; for spur "S"
                            ' the spur level follows.
                            tt(RecordCount) = tt(RecordCount) & Space(30) & Fmt(BIR, "#0") & " " & SpurCode(Segment)

                            If SpurCode(Segment) = "S" Then
                                tt(RecordCount) = tt(RecordCount) & " " & Format(SpurLevel(Segment), "0")
                            End If

                        End If

                        ' Backward running takes records from ToPt to FromPt and repeats the
                        ' forward steps, writing "B" in column 59.
                        If Val(Mid(tt(0), 17, 4)) = ToPt And Val(Mid(tt(0), 21, 4)) = FromPt And _
                        Mid(tt(21), 36, 1) <> "F" And Mid(tt(21), 36, 1) <> "O" Then

                            RecordCount = RecordCount + 1
                            Backsites = Backsites + 1

                            If datRunDate < arrERunDt(SectNum) Then arrERunDt(SectNum) = datRunDate
                            If datRunDate > arrLRunDt(SectNum) Then arrLRunDt(SectNum) = datRunDate

                            If StadiaFactor(BIR) = 0 And Val(Mid(tt(0), 49, 10)) > 0 Then
                                StadiaFactor(BIR) = CSng(Val(InputBox("Stadia factor of inst?", My.Application.Info.Title, "100")))
                            End If

                            If RodFactor = 0 Then
                                RodFactor = CSng(Val(InputBox("No. Rod units/meter?", My.Application.Info.Title, "100")))
                            End If

                            SR = Val(Mid(tt(0), 49, 4)) + Val(Mid(tt(0), 53, 1)) / 10 + _
                            Val(Mid(tt(0), 54, 4)) + Val(Mid(tt(0), 58, 1)) / 10

                            If SR > 0 Then
                                If Mid(tt(0), 48, 1) = "F" Then
                                    ObsDist = SR * StadiaFactor(BIR) / RodFactor / 1000
                                ElseIf Mid(tt(0), 48, 1) = "H" Then
                                    ObsDist = SR * 2 * StadiaFactor(BIR) / RodFactor / 1000
                                End If
                            Else
                                ObsDist = Val(Mid(tt(0), 61, 5))
                            End If

                            BRR = Val(Mid(tt(0), 68, 10))   'LCS
                            RScale = (RodScale(1) + RodScale(2)) / 2000

                            De = BRR * RScale
                            ec = (sngRodTemp - (RodStanTemp(1) + RodStanTemp(2)) / 2) * BRR * _
                                             ((RodCOE(1) + RodCOE(2)) / 20000)

                            If intRecType = 41 Then
                                If Trim(Mid(tt(21), 45, 5)) = "" Then
                                    PrintLine(ErrFileNum, "Upper probe temperature not found in Col 45-49.")
                                    PrintLine(ErrFileNum, "----> " & Mid(tt(21), 7))
                                Else
                                    Temp1 = Val(Mid(tt(21), 45, 5))
                                End If
                                If Trim(Mid(tt(21), 50, 5)) = "" Then
                                    PrintLine(ErrFileNum, "Lower probe temperature not found in Col 50-54.")
                                    PrintLine(ErrFileNum, "----> " & Mid(tt(21), 7))
                                Else
                                    Temp2 = Val(Mid(tt(21), 50, 5))
                                End If

                                'Unit F=Fahrenheit
                                If Mid(tt(21), 44, 1) = "F" Then
                                    ' This converts Fahrenheit to Celsius by formula, giving the
                                    ' same result as the FtoC call in the forward branch.
                                    Temp2 = (Temp2 - 32) * 5 / 9
                                    Temp1 = (Temp1 - 32) * 5 / 9
                                End If

                                ' The reading runs from ToPt back, so half of it is subtracted to
                                ' reach the midpoint elevation above FromPt.
                                e1 = Elev(FromPt) - BRR / 2

                                If Trim(strMBSfromBKrec) = "" Then
                                    'If there is no MBS in the 43 rec,
                                    dblMBS = 0
                                    If Trim(strRefCorr) <> "" Then refcor = Val(strRefCorr) / 1000
                                Else
                                    dblMBS = Val(strMBSfromBKrec)

                                    refrac(BotProbeHt, Temp2, TopProbeHt, Temp1, dblMBS, e1, refcor)
                                    strRefCorr = Format(refcor, "")
                                End If
                            End If

                            If Trim(strRefCorr) <> "" Then
                                strRefCorr = Format(refcor * 1000, "##0.000")
                                strRefCorr = Fmt3(strRefCorr, 7)
                                strRefFlag = " "
                            Else
                                strRefCorr = Space(7)
                                strRefFlag = "@"
                                booRefCor = False
                            End If

                            If RodOneCode(BIR) = "316" Then
                                strRodCorr = Mid(tt(21), 37, 7)
                            Else
                                strRodCorr = Fmt(((De + ec) * 1000), "##0.000")
                                strRodCorr = Fmt3(strRodCorr, 7)
                            End If

                            tt(21) = Strings.Left(tt(21), 28) & strRefCorr & Mid(tt(21), 36, 1) & strRodCorr & Mid(tt(21), 44)

                            If booRodCor = False And RodOneCode(BIR) <> "316" Then
                                tt(21) = Strings.Left(tt(21), 36) & Space(7) & Mid(tt(21), 44, 17)
                            End If

                            If intRecType = 41 Then
                                PrintLine(Rec43FileNum, tt(21))
                            Else
                                PrintLine(Rec43FileNum, Strings.Left(tt(21), 28))
                            End If

                            If RodOneCode(BIR) = "316" Then
                                BRR = BRR + Val(strRodCorr) / 1000
                            ElseIf booRodCor Then
                                ZeroCorr = 0
                                BRR = BRR + (ec + De + ZeroCorr)
                            End If

                            BRR = BRR + refcor

                            'Year
                            If Val(strCentury) >= 18 And Val(strCentury) <= 20 Then
                                tt(RecordCount) = tt(RecordCount) & strCentury
                            ElseIf Val(Mid(tt(0), 11, 2)) > 50 Then
                                tt(RecordCount) = tt(RecordCount) & "19"
                            Else
                                tt(RecordCount) = tt(RecordCount) & "20"
                            End If

                            tt(RecordCount) = tt(RecordCount) & Mid(tt(0), 11, 6) & " "

                            'time
                            tt(RecordCount) = tt(RecordCount) & Mid(tt(0), 26, 2) & ":"
                            tt(RecordCount) = tt(RecordCount) & Mid(tt(0), 28, 2)

                            tt(RecordCount) = tt(RecordCount) & " " & "B" & " "
                            tt(RecordCount) = tt(RecordCount) & Fmt(sngRodTemp, "##0.0 ")
                            tt(RecordCount) = tt(RecordCount) & Fmt(ObsDist, "#0.000 ")
                            tt(RecordCount) = tt(RecordCount) & Fmt(BRR, "###0.00000")

                            If booRodCor Or RodOneCode(BIR) = "316" Then
                                tt(RecordCount) = tt(RecordCount) & "   "
                            Else
                                tt(RecordCount) = tt(RecordCount) & "  *"
                            End If

                            tt(RecordCount) = tt(RecordCount) & strRefFlag & " "
                            tt(RecordCount) = tt(RecordCount) & Space(30) & Fmt(BIR, "#0") & " " & SpurCode(Segment)
                            If SpurCode(Segment) = "S" Then
                                tt(RecordCount) = tt(RecordCount) & " " & Format(SpurLevel(Segment), "0")
                            End If

                        End If
                End Select

                ' The scan moves to the next record in arrBbkRecs.
                r = r + 1
            Loop

            ' The scan moves to the next start index from arrBbkNdx.
            j = j + 1

        Loop

        ' HalprnLandscape receives the built lines and their count. The Dist, ElDif and sngFB it
        ' leaves are carried to ToPt; for example, Elev 100.0 plus ElDif 1.23456 gives 101.23456.
        Call HalprnLandscape(tt, RecordCount, Dist, ElDif, sngFB)
        AccDist(ToPt) = AccDist(FromPt) + Dist
        AccFB(ToPt) = AccFB(FromPt) + sngFB
        Elev(ToPt) = Elev(FromPt) + ElDif

        ' The from-point header keeps its first 89 columns, then gains sngFB and ElDif, then cols
        ' 108-127 follow.
        tt(2) = Strings.Left(tt(2), 89) & Fmt(sngFB, "##0.00 ") & Fmt(ElDif, "###0.00000") & " " & Mid(tt(2), 108, 20)

        'Check that both F and B records exist
        LBC = False
        LBR = False
        BI = 1
        Do Until BI > 20
            If Mid(tt(BI), 59, 1) = "F" And Mid(tt(BI), 85, 1) <> "R" Then LBC = True
            If Mid(tt(BI), 59, 1) = "B" And Mid(tt(BI), 85, 1) <> "R" Then LBR = True

            If BI = 2 And SectNum > 1 And CDate(arrLRunDt(InSectNum(FromPt))) <> CDate("01/01/1800") Then
                If arrERunDt(SectNum) > DateAdd(DateInterval.Day, 14, arrLRunDt(InSectNum(FromPt))) Then
                    Print(AbsFileNum, New String("*"c, 34) & " WARNING - POSSIBLE LEVELING DATE DISCONTINUITY (")
                    Print(AbsFileNum, Format(DateDiff(DateInterval.Day, arrLRunDt(InSectNum(FromPt)), arrERunDt(SectNum)), ""))
                    PrintLine(AbsFileNum, " Days) " & New String("*"c, 34))
                ElseIf DateAdd(DateInterval.Day, 14, arrLRunDt(SectNum)) < arrERunDt(InSectNum(FromPt)) Then
                    Print(AbsFileNum, New String("*"c, 34) & " WARNING - POSSIBLE LEVELING DATE DISCONTINUITY (")
                    Print(AbsFileNum, Format(DateDiff(DateInterval.Day, arrLRunDt(SectNum), arrERunDt(InSectNum(FromPt))), ""))
                    PrintLine(AbsFileNum, " Days) " & New String("*"c, 34))
                End If
            End If
            ' Printing stops at the first blank line, so unused slots after the observations are
            ' not written.
            If Trim(tt(BI)) = "" Then Exit Do
            PrintLine(AbsFileNum, tt(BI))

            BI = BI + 1
        Loop

        ' "!!" flags the accumulated sngFB when it exceeds sqrt(AccDist) × tol + 0.4 × AccDist.
        ' For example, AccDist 4 and tol 3 allow 2 × 3 + 1.6 = 7.6.
        Print(AbsFileNum, TAB(67), Fmt(AccDist(ToPt), "#0.000"))
        If Math.Abs(AccFB(ToPt)) > Math.Sqrt(AccDist(ToPt)) * Val(tol) + AccDist(ToPt) * 0.4 Then
            Print(AbsFileNum, TAB(85), "!!")
            blnAccSecMis = True
        End If
        Print(AbsFileNum, TAB(90), Fmt(AccFB(ToPt), "##0.00"))
        Print(AbsFileNum, TAB(97), Fmt(Elev(ToPt), "###0.00000"))

        ' Points flagged in blnEBM also show DesEl(ToPt) at column 108.
        If blnEBM(ToPt) = True Then Print(AbsFileNum, TAB(108), Fmt(DesEl(ToPt), "###0.0000"))
        PrintLine(AbsFileNum, "")

        'Close these files so the next turning point can open them.
        FileClose(AbsFileNum, Rec43FileNum, ErrFileNum)
        ' ObsDist holds the last matched observation's value and is raised to at least 0.1. For
        ' example, 0.25 with tol 4 allows |sngFB| up to 2.0 before the section is logged.
        If ObsDist < 0.1 Then ObsDist = 0.1
        If Math.Sqrt(Math.Abs(ObsDist)) * Val(tol) < Math.Abs(sngFB) Then
            ErrFile1 = FreeFile()
            FileOpen(ErrFile1, ErrFile, OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
            Print(ErrFile1, "Section from " & Format(FromPt, "0000") & " to " & Format(ToPt, "0000"))
            Print(ErrFile1, " failed to meet closure tolerance (")
            PrintLine(ErrFile1, Fmt(Math.Sqrt(Math.Abs(ObsDist)) * Val(tol), "##.#") & " mm)")
            FileClose(ErrFile1)
        End If

        ' The both-directions requirement is skipped only when both ends are flagged in blnEBM.
        If blnEBM(FromPt) = False Or blnEBM(ToPt) = False Then
            If LBC = False Or LBR = False Then
                ErrFile1 = FreeFile()
                FileOpen(ErrFile1, ErrFile, OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
                Print(ErrFile1, "Section from " & Format(FromPt, "0000") & " to " & Format(ToPt, "0000"))
                PrintLine(ErrFile1, " does not have at least one forward and one backward running.")
                FileClose(ErrFile1)
            End If
        End If

        ' When either point lacks a position, ErrMsg is set and control falls through to
        ' ErrorHandler, so the message is shown and logged there.
        If Trim(LatLon(FromPt)) = "" Then
            ErrMsg = "No geographic position found for " & Format(FromPt, "0000")
        ElseIf Trim(LatLon(ToPt)) = "" Then
            ErrMsg = "No geographic position found for " & Format(ToPt, "0000")
        Else
            'Calculate distance with azimuth Then compare to measured value
            strLatLon = Strings.Left(LatLon(FromPt), 6)
            dblStartLat = DMSToRad(strLatLon)

            strLatLon = Mid(LatLon(FromPt), 7, 7)
            dblStartLon = DMSToRad(strLatLon)

            strLatLon = Strings.Left(LatLon(ToPt), 6)
            dblEndLat = DMSToRad(strLatLon)

            strLatLon = Mid(LatLon(ToPt), 7, 7)
            dblEndLon = DMSToRad(strLatLon)

            'Calculate azimuth and distance from point to point ("GeoComps")
            Call GeoInv(dblStartLat, dblStartLon, dblEndLat, dblEndLon, dblAz, dblAZr, dblDirectDistance)
            ' The inverse distance is divided by 1000 so it compares with Dist.
            dblDirectDistance = dblDirectDistance / 1000

            ErrFile1 = FreeFile()
            ' Distances.tmp gets one row per section: the points, the to point's position, and the
            ' measured and inverse distances, with " *" when they differ by more than 0.2.
            FileOpen(ErrFile1, gblAppDataFolder & "Distances.tmp", OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
            Print(ErrFile1, TAB(3), Format(FromPt, "0000"), TAB(9), Format(ToPt, "0000"))
            Print(ErrFile1, TAB(24), Strings.Left(LatLon(ToPt), 6), TAB(38), Mid(LatLon(ToPt), 7, 7))

            Print(ErrFile1, TAB(56), Fmt(Dist, "#0.00"), TAB(68), Fmt(dblDirectDistance, "#0.00"))

            If Math.Abs(dblDirectDistance - Dist) > 0.2 Then
                PrintLine(ErrFile1, " *")
            Else
                PrintLine(ErrFile1, "")
            End If
            FileClose(ErrFile1)
            If Math.Abs(dblDirectDistance - Dist) > 0.2 Then
                FileOpen(ErrFile1, ErrFile, OpenMode.Append)
                Print(ErrFile1, "Section from " & Format(FromPt, "0000") & " to " & Format(ToPt, "0000"))
                Print(ErrFile1, " - Inverse (" & Format(dblDirectDistance, "#0.000"))
                Print(ErrFile1, ") does not check measured (")
                PrintLine(ErrFile1, Format(Dist, "#0.000") & ")")
                FileClose(ErrFile1)
            End If
            ' Leaving here on success keeps the error handler from running.
            Exit Sub
        End If

' This handler is reached by any runtime error and by the missing-position path above.
ErrorHandler:
        FileClose(ErrFile1, AbsFileNum, Rec43FileNum, ErrFileNum)
        MsgBox(ErrMsg & vbNewLine & Err.Description, MsgBoxStyle.Critical, "Get Section Info-Landscape")
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "GetSectionLinfoLandscape")
    End Sub

End Class
