' Reads angles and distances from a surveying instrument over a serial port. It also sends set-up
' command sequences, forwards raw command lists with their replies, and looks up the instrument's
' record in the Inst.par support file. The caller sets strInstMake, strInstModel and strComPort
' first. Each instrument routine then branches on the make, and for one make also on the model,
' configures the shared SerialPort mySP with that make's line settings, opens it, exchanges
' commands timed by busy-wait loops on VB.Timer, and closes it. Replies are parsed at fixed
' character positions or by splitting on separators, so any change in reply layout moves every
' offset. GetHVD, SetZero and SwitchDistUnits track the current stage in a local code bb, which
' their DoError blocks turn into the text returned in ErrMsg.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.IO
Imports System.IO.Ports
Module modTSInterface

    ''' <summary>
    ''' Picks the branch in every instrument routine. GetHVD, SetZero, SwitchDistUnits and
    ''' CheckBattery compare it after Trim, while SetInstParam compares it as is. In GetHVD a blank
    ''' value takes the manual-entry path.
    ''' </summary>
    Public strInstMake As String
    ''' <summary>
    ''' Chooses the model group inside one make's branch. The Select statements compare it after
    ''' Trim, but GetHVD's 50-byte wait test compares it untrimmed.
    ''' </summary>
    Public strInstModel As String
    Public strJSI As String
    ''' <summary>
    ''' Used as the SerialPort PortName, and as the prefix of the device string given to FileOpen.
    ''' For example "COM1" becomes "COM1:2400,E,7,1,cs,ds,cd".
    ''' </summary>
    Public strComPort As String

    ''' <summary>
    ''' One port object is shared by every routine here. Each routine assigns all line settings
    ''' before Open and closes the port when it finishes, so calls must not overlap. GetZeissAnswer
    ''' writes to it without opening it and relies on the caller having done so.
    ''' </summary>
    Private ReadOnly mySP As New SerialPort

    ''' <summary>
    ''' Reads every record of Inst.par and returns in strEData the first record whose first three
    ''' characters give intJSI under Val. On entry strEData may hold a six-character name instead. A
    ''' record whose characters 52 to 57 (4 + 12 * 4 = 52) equal that name also ends the search, and
    ''' when intJSI is 0 that record is copied into strEData. ErrMsg is cleared once the file is
    ''' found. It is set again when the file is missing, when FTA leaves a message, or when no
    ''' record stops the loop.
    ''' </summary>
    Public Sub GetEquipData(ByVal intJSI As Short, ByRef strEData As String, ByRef ErrMsg As String)
        'Returns an equipment record from the Inst.par file matching input JSI
        'or first equipment record found that matches equipment name of input JSI.
        'Adapted from WILD TC1000 Profile

        'Note  Serial ports [Svar]
        '  0       NOT ASSIGNED
        '  1       COM1:
        '  2       COM2:
        '  3       COM3:
        '  4       COM4:

        'Note  Transmission speed (band	rate) [Svar]
        '  0       1200 Bd
        '  1       2400 Bd
        '  2       9600 Bd

        'Note  Dataformat [Svar]	
        '  0       Trimble
        '  1       GSI

        'Note  Parity [Svar]
        '  0       NONE
        '  1       EVEN
        '  2       ODD

        'Note  Data bits [Svar]
        '  0       7 Data bits
        '  1       8 Data bits

        'Note  Stop bits [Svar]
        '  0       1 Stop bit
        '  1       2 Stop bits

        'Note  CR/LF [Svar]
        '  0       CR
        '  1       CR/LF

        Dim asRec() As String       'Array to hold FTA output; (rows)
        Dim intCtr As Integer       'File line counter
        Dim strFileType As String = ""
        Dim strEqPath As String = ""

        ' No separator is inserted here, so SupportFilePath must already end with one for the file
        ' to be found.
        strEqPath = SupportFilePath & "Inst.par"
        If Not File.Exists(strEqPath) Then
            ErrMsg = "Inst.par file not found!"
            Exit Sub
        Else
            ErrMsg = ""
        End If

        ' asRec starts as a one-element array before it is handed to FTA by reference.
        Erase asRec
        ReDim asRec(0)

        ' FTA gets the path, the array, a file-type string and ErrMsg. Any text left in ErrMsg
        ' after the call ends the lookup with that message.
        FTA(strEqPath, asRec, strFileType, ErrMsg, False)
        If ErrMsg <> "" Then Exit Sub

        'asRec now contains all records in Inst.par
        'Read for matching (or first similar) record
        With asRec
            ' Val reads leading digits, so a record starting "012" gives 12 and matches intJSI 12.
            ' A record whose first characters are not digits gives 0. With intJSI 0 the first such
            ' record is therefore taken by the first test, before any name comparison.
            For intCtr = LBound(asRec) To UBound(asRec)
                'Test for JSI entered first
                If Val(Left(asRec(intCtr), 3)) = intJSI Then
                    'Match if JSI matches first 3 digits
                    strEData = asRec(intCtr)
                    Exit For
                Else
                    'Match if equipment name matches
                    If strEData <> "" And Mid(asRec(intCtr), 4 + 12 * 4, 6) = strEData Then
                        'A matching record was previously found
                        'and this record has the same name
                        If intJSI = 0 Then
                            ' intJSI is ByVal, so this change is not seen by the caller.
                            intJSI = Val(Left(asRec(intCtr), 3))
                            strEData = asRec(intCtr)
                        End If
                        ' Any name match ends the loop. When intJSI is nonzero, the method returns
                        ' with strEData still holding the name and ErrMsg empty.
                        Exit For
                    End If
                End If
            Next intCtr
        End With

        ' A For loop that ends without Exit For leaves intCtr one past UBound, which is how a miss
        ' is detected. Every Exit For leaves it at or below UBound.
        If intCtr > UBound(asRec) Then
            ErrMsg = "Equipment not found!"
        End If


    End Sub


    ''' <summary>
    ''' Fills Ha, Va and D as strings from the instrument chosen by strInstMake. Some makes also set
    ''' strUnits from the reply. The accepted Mode values differ by make: 0 is angles only wherever
    ''' handled, 1 also measures distance, 2 is handled by several makes, 4 asks one make for the
    ''' vertical angle alone, and 5 is one more command choice for another make. TimeOut is in
    ''' seconds, since it is compared with differences of VB.Timer. Rxd carries the manual-entry
    ''' text in and the last raw reply out.
    ''' </summary>
    Public Sub GetHVD(ByVal TimeOut As Short, ByVal Mode As Short, ByRef Ha As String, ByRef Va As String, ByRef D As String, ByRef strUnits As String, ByRef Rxd As String, ByRef ErrMsg As String, Optional ByVal blnSpcFmt As Boolean = False)
        'GetHVD returns the instrument angles and distance
        'Mode = 0  get hz and v angles only
        'Mode = 1  meas and get hz and v angles and distance
        'blnSpcFmt puts a space to indicate secs

        'Rxd = input/ouput string
        'strUnits = M or F
        'Ha, Va, and D are output variables
        'All other variables are output variables


        Dim bb As Short
        Dim Asep() As String
        ' The string replies are compared against, and the one written back after a data block.
        ' Its first five characters, without the trailing CR LF, are also tested to detect an
        ' instrument that sends no line endings.
        Dim TXD As String = Chr(6) & "006" & Chr(3) & Chr(13) & Chr(10)
        Dim numIn As Short

        Dim tstr As String = ""

        Dim Rdng As Double

        Dim i As Integer
        Dim hStr As String
        Dim vStr As String
        Dim dstr As String

        Static strMa As String = ""
        Static strMv As String = ""

        Dim lTimer As Single
        Dim lTimer2 As Single
        Dim strTmp As String = ""
        ' The readings given in Rxd, kept for manual entry since Rxd is cleared below.
        Dim strRxdIn As String = Rxd

        ' A runtime exception, such as a port that fails to open, jumps to DoError, where the
        ' latest bb picks the message. bb is reassigned just before each stage so that the message
        ' names the step that failed.
        On Error GoTo DoError

        ' Outputs are cleared first, so a make that matches no Case returns empty strings with
        ' ErrMsg cleared at the end.
        Rxd = ""
        Ha = ""
        Va = ""
        D = ""

        'Note  Instrument manufacturers names [Svar]
        '  0       TRIMBLE
        '  2       LEITZ
        '  3       MANUAL
        '  4       NIKON
        '  5       PENTAX
        '  6       TOPCON
        '  7       WILD
        '  11       ZEISS

        Select Case Trim(strInstMake)

            ' Runs at 9600 baud, no parity, 8 data bits and 1 stop bit. The request is repeated
            ' until a usable reply arrives or TimeOut passes. The reply's lines are then split
            ' into fields for the three values.
            Case "TRIMBLE"

                'Set pointer for error display
                bb = 3

                'Initialize COM port for 9600 trimble
                With mySP
                    .PortName = strComPort
                    .BaudRate = 9600
                    .Parity = Parity.None
                    .DataBits = 8
                    .StopBits = StopBits.One
                    .Open()
                    ' Bytes already waiting are thrown away, and the code then idles a full second
                    ' before sending anything.
                    If .BytesToRead > 0 Then
                        .DiscardInBuffer()
                        lTimer = VB.Timer
                        Do While VB.Timer - lTimer < 1
                        Loop
                        ''just to clear the com port
                    End If

                    'Turn on tilt if 1, TruTilt
                    bb = 1
                    ' In Mode 1 a two-letter command with CR is written and a fixed 3 s passes
                    ' before the first request. Its reply is not read separately, so any answer
                    ' stays buffered and comes back with the first read below.
                    If Mode = 1 Then

                        strTmp = "TG" & Chr(13)
                        .Write(strTmp)
                        lTimer = VB.Timer + 3
                        Do While VB.Timer < lTimer
                        Loop
                    End If

                    'Measure and get hz, v, and/or distance
                    strTmp = "RGN" & Chr(13)

                    lTimer2 = VB.Timer
                    bb = 6

                    ' Each pass writes the request, waits 0.2 s and reads whatever has arrived.
                    ' The 1 s pause runs only when that reply is not yet acceptable. Mode 1
                    ' accepts a reply only once it contains "SD", while other Modes accept any
                    ' text. When TimeOut runs out, Rxd holds the last read, which may be empty.
                    Do While VB.Timer - lTimer2 < TimeOut

                        .Write(strTmp) 'Send request
                        lTimer = VB.Timer + 0.2 'Give TS time to respond
                        Do While VB.Timer < lTimer
                        Loop

                        Rxd = .ReadExisting() 'Read the response

                        If Mode = 1 Then 'If it measured distance then must check for tilt errors
                            If InStr(1, Rxd, "SD") > 0 Then Exit Do
                        Else
                            If Len(Rxd) > 0 Then Exit Do
                        End If

                        lTimer = VB.Timer + 1  'Give TS time to compute
                        Do While VB.Timer < lTimer
                        Loop
                    Loop

                    'Close port
                    bb = 12
                    ' If Close raises, DoError reports bb 12 and returns at once, without the
                    ' final IsOpen check.
                    .Close()

                End With

                'Extract angles from string
                If Len(Rxd) > 1 Then
                    ' CR becomes a comma, and LF and Chr(4) are dropped, so the reply's lines can
                    ' be split on commas. A reply of 0 or 1 character counts as no data (bb 8).
                    Rxd = Replace(Rxd, Chr(13), ",")
                    Rxd = Replace(Rxd, Chr(10), "")
                    Rxd = Replace(Rxd, Chr(4), "")
                Else
                    bb = 8
                    GoTo DoError
                End If

                ' Asep(0) is ignored. Fields 1, 2 and 3 give Ha, Va and D with their first three
                ' characters dropped, so a field "abc123.4500" yields "123.4500".
                Asep = Split(Rxd, ",")

                If Mode = 0 Then
                    Ha = Mid(Asep(1), 4)
                    Va = Mid(Asep(2), 4)
                    D = ""
                Else
                    Ha = Mid(Asep(1), 4)
                    Va = Mid(Asep(2), 4)
                    D = Mid(Asep(3), 4)
                End If


            ' Modes 0, 1 and 2 each pick a two-letter command ending in CR. The port runs at 1200
            ' baud, no parity, 8 data bits and 1 stop bit.
            Case "LEITZ", "SOKKIA"

                Select Case Mode
                    Case 0
                        strTmp = "Ee" & Chr(13)
                    Case 1
                        strTmp = "Ea" & Chr(13)
                    Case 2
                        strTmp = "Eb" & Chr(13)
                End Select

                'Set pointer for error display
                bb = 3

                'Initialize COM port for 1200 leitz
                With mySP
                    .PortName = strComPort
                    .BaudRate = 1200
                    .Parity = Parity.None
                    .DataBits = 8
                    .StopBits = StopBits.One
                    .Open()
                    If .BytesToRead > 0 Then
                        .DiscardInBuffer()
                        lTimer = VB.Timer
                        Do While VB.Timer - lTimer < 1
                        Loop
                        ''just to clear the com port
                    End If

                    bb = 5
                    .Write(strTmp) 'Send request

                    lTimer = VB.Timer
                    bb = 10
                    Do While VB.Timer - lTimer < TimeOut  'Set a timeout
                        ' The colon puts two statements on the If line, so bb is cleared only when
                        ' more than 39 bytes, that is at least 40, are buffered. bb still being 10
                        ' after the loop is how the timeout is detected.
                        If .BytesToRead > 39 Then bb = 0 : Exit Do
                    Loop

                    If bb = 10 Then GoTo DoError

                    Rxd = .ReadExisting() 'Read the response

                    'Close port
                    .Close()
                End With

                ' Only CR LF pairs are removed before the comma split, so a lone CR or LF would
                ' stay inside a field.
                If Len(Rxd) > 1 Then
                    Rxd = Replace(Rxd, vbCrLf, "")
                Else
                    bb = 8
                    GoTo DoError
                End If

                ' Fields are counted from 0. Mode 0 takes Ha from field 5 and Va from field 4.
                ' Other Modes take Ha from field 6, Va from field 5 and D from field 4.
                Asep = Split(Rxd, ",")
                If Mode = 0 Then
                    Ha = Asep(4 + 1)
                    Va = Asep(3 + 1)
                    D = ""
                Else
                    Ha = Asep(5 + 1)
                    Va = Asep(4 + 1)
                    D = Asep(3 + 1)
                End If


            ' No port is used. The text the caller passed in Rxd, saved in strRxdIn, is split on
            ' single spaces, and words 1 to 3 become Ha, Va and D, skipping word 0. "P1 123.4500
            ' 89.5900 100.000" gives Ha "123.4500", Va "89.5900" and D "100.000". Fewer than four
            ' words raise an index error, which DoError reports through Err.Description because bb
            ' is still 0. Repeated spaces produce empty words that shift the fields.
            Case "MANUAL", ""

                Asep = Split(strRxdIn, " ")

                Ha = Asep(1)
                Va = Asep(2)
                D = Asep(3)


            ' Runs at 4800 baud, no parity, 8 data bits and 1 stop bit. Modes 0 and 4 send a
            ' framed query for one angle and read it at fixed positions. Mode 1 runs three
            ' exchanges and finds each value by its two-letter tag. Other Modes send nothing and
            ' return empty outputs. tstr is the frame removed from the Mode 1 reply before its
            ' tags are searched.
            Case "NIKON"

                'Nikon Total Stations
                '4800, 8, n, 1, Both ends CR.  DR100 uses LF

                ''***DR200***

                tstr = Chr(1) & "TC" & Chr(2)

                'Set pointer for error display
                bb = 3

                'Initialize COM port for 4800 nikon
                With mySP
                    .PortName = strComPort
                    .BaudRate = 4800
                    .Parity = Parity.None
                    .DataBits = 8
                    .StopBits = StopBits.One

                    .Open()

                    Select Case Mode
                        Case 0, 4
                            'Get hz or v angle

                            If Mode = 0 Then
                                strTmp = "?HAN" & Chr(3) & "R"
                            Else
                                strTmp = "?VAN" & Chr(3) & " "
                            End If
                            ' The query is wrapped in a leading frame and a Chr(4) terminator, and
                            ' a 0.2 s pause comes before the write.
                            strTmp = Chr(1) & "CT" & Chr(2) & strTmp & Chr(4)

                            lTimer = VB.Timer + 0.2 'Give TS time to respond
                            Do While VB.Timer < lTimer
                            Loop

                            bb = 6
                            .Write(strTmp) 'Send request

                            lTimer = VB.Timer + TimeOut
                            bb = 10
                            ' More than 29 bytes end the wait early. Whatever is buffered is then
                            ' read even if fewer arrived, and only an all-blank reply is treated
                            ' as missing data.
                            Do While VB.Timer < lTimer
                                If .BytesToRead > 29 Then bb = 0 : Exit Do
                            Loop

                            Rxd = .ReadExisting() 'Read the response

                            If Trim(Rxd) = "" Then
                                bb = 8
                                GoTo DoError
                            End If
                            If Mode = 0 Then
                                ' Characters 17 to 19 give the whole degrees and 21 to 24 the
                                ' fraction, skipping character 20. If characters 17 to 24 are "123
                                ' 4567", the text becomes "123.4567" before Fmt is applied with
                                ' "##0.0000".
                                Ha = Mid(Rxd, 17, 3) & "." & Mid(Rxd, 21, 4)
                                Ha = Fmt(Ha, "##0.0000")
                            Else
                                Va = Mid(Rxd, 17, 3) & "." & Mid(Rxd, 21, 4)
                                Va = Fmt(Va, "##0.0000")
                            End If

                        Case 1

                            'Measure and get Hz, V and distance
                            strTmp = ""

                            bb = 4
                            ' The reply to this write is awaited for more than 7 bytes or TimeOut.
                            ' It is read and then replaced by the next read.
                            .Write(strTmp) 'Turn on laser

                            lTimer = VB.Timer
                            Do While VB.Timer - lTimer < TimeOut 'Check for turn on
                                If .BytesToRead > 7 Then Exit Do
                            Loop

                            Rxd = .ReadExisting() 'Read the response

                            'Give nikon time to respond
                            lTimer = VB.Timer
                            Do While VB.Timer - lTimer < 0.2
                            Loop

                            strTmp = ""
                            bb = 5
                            .Write(strTmp) 'Measure Hz

                            lTimer = VB.Timer
                            Do While VB.Timer - lTimer < 1
                            Loop

                            Rxd = .ReadExisting() 'Read the response

                            lTimer = VB.Timer
                            ' The last read waits for more than 47 bytes. Every tstr frame is then
                            ' removed, and the HA, VA and SD tags are searched in what remains.
                            bb = 10
                            Do While VB.Timer - lTimer < TimeOut 'Check for turn on
                                If .BytesToRead > 47 Then bb = 0 : Exit Do
                            Loop

                            Rxd = .ReadExisting()
                            Rxd = Replace(Rxd, tstr, "")
                            If Rxd = "" Then
                                bb = 8
                                GoTo DoError
                            End If

                            'Grab the hz
                            numIn = InStr(1, Rxd, "HA")
                            ' Each value sits at fixed offsets after its tag. With "HA" at
                            ' position 10, degrees come from characters 14 to 16 and the fraction
                            ' from 17 to 20. If a tag is absent, InStr returns 0 and the offsets
                            ' count from the start of the string.
                            Ha = Mid(Rxd, numIn + 4, 3) & "." & Mid(Rxd, numIn + 7, 4)
                            Ha = Fmt(Ha, "##0.0000")


                            numIn = InStr(1, Rxd, "VA")

                            Va = Mid(Rxd, numIn + 4, 3) & "." & Mid(Rxd, numIn + 7, 4)
                            Va = Fmt(Va, "##0.0000")


                            numIn = InStr(1, Rxd, "SD")
                            ' The distance takes five digits at tag + 4 and three decimals at tag
                            ' + 9. With "SD" at position 40 that is characters 44 to 48, a point,
                            ' then 49 to 51.
                            D = Mid(Rxd, numIn + 4, 5) & "." & Mid(Rxd, numIn + 9, 3)
                            D = Fmt(D, "###0.000")


                    End Select

                    'Close port
                    .Close()

                End With


            ' Modes 0, 1 and 2 each select a one-character command with no terminator. The port is
            ' set to 1200 baud, no parity, 8 data bits and 1 stop bit. After a 0.2 s pause any
            ' pending bytes are discarded before the request goes out.
            Case "PENTAX"

                'Pentax Totals Stations
                '1200, E, 7, 1
                Select Case Mode
                    Case 0
                        strTmp = "e"
                    Case 1
                        strTmp = "a"
                    Case 2
                        strTmp = "b"
                End Select

                'Set pointer for error display
                bb = 3

                'Initialize COM port for 1200 pentax
                With mySP
                    .PortName = strComPort
                    .BaudRate = 1200
                    .Parity = Parity.None
                    .DataBits = 8
                    .StopBits = StopBits.One

                    .Open()

                    'Give TS time to respond
                    lTimer = VB.Timer + 0.2
                    Do While VB.Timer < lTimer
                    Loop

                    If .BytesToRead > 0 Then
                        .DiscardInBuffer()
                        lTimer = VB.Timer + 0.2
                        Do While VB.Timer < lTimer
                        Loop
                        ''just to clear the com port
                    End If

                    .Write(strTmp) 'Send request

                    lTimer = VB.Timer
                    bb = 10
                    ' Mode 0 needs more than 30 bytes and other Modes more than 41. bb still 10
                    ' after the loop means the timeout came first.
                    Do While VB.Timer - lTimer < TimeOut  'Set a timeout
                        If Mode = 0 Then
                            If .BytesToRead > 30 Then bb = 0 : Exit Do
                        Else
                            If .BytesToRead > 41 Then bb = 0 : Exit Do
                        End If
                    Loop

                    If bb = 10 Then GoTo DoError

                    Rxd = .ReadExisting() 'Read the response

                    'Give TS time to compute
                    lTimer = VB.Timer + 0.2
                    Do While VB.Timer < lTimer
                    Loop

                    'Close port
                    .Close()

                End With

                ' CR, LF and Chr(0) are removed before parsing, so the positions below count
                ' characters of the stripped reply, not of the raw bytes.
                If Len(Rxd) > 1 Then
                    Rxd = Replace(Rxd, Chr(13), "")
                    Rxd = Replace(Rxd, Chr(10), "")
                    Rxd = Replace(Rxd, Chr(0), "")
                Else
                    bb = 8
                    GoTo DoError
                End If

                ' Ha joins characters 7 to 12 with 14 and 15, leaving out character 13. Va does
                ' the same with 22 to 27 and 29 to 30, and D takes characters 35 to 42. No point
                ' is inserted before Fmt is applied.
                Ha = Mid(Rxd, 7, 6) & Mid(Rxd, 14, 2)
                Ha = Fmt(Ha, "##0.0000")


                Va = Mid(Rxd, 22, 6) & Mid(Rxd, 29, 2)
                Va = Fmt(Va, "#00.0000")


                D = Mid(Rxd, 35, 8)
                D = Fmt(D, "###0.000")


            ' Modes 0, 1, 2 and 5 each select a command ending in Chr(3) and CR LF. The exchange
            ' has four steps: send the mode command and expect TXD, send the measure command and
            ' expect TXD, wait for the data block, then write TXD back to acknowledge it.
            Case "TOPCON"

                Select Case Mode

                    Case 0
                        strTmp = "Z10091" & Chr(3) & Chr(13) & Chr(10)

                    Case 1
                        strTmp = "Z34093" & Chr(3) & Chr(13) & Chr(10)

                    Case 2
                        strTmp = "Z44090" & Chr(3) & Chr(13) & Chr(10)

                    Case 5
                        strTmp = "Z32091" & Chr(3) & Chr(13) & Chr(10)

                End Select


                'Set pointer for error display
                bb = 3

                ' Runs at 1200 baud, even parity, 7 data bits and 1 stop bit.
                With mySP
                    .PortName = strComPort
                    .BaudRate = 1200
                    .Parity = Parity.Even
                    .DataBits = 7
                    .StopBits = StopBits.One

                    .Open()

                    'Give TS time to respond
                    lTimer = VB.Timer + 0.2
                    Do While VB.Timer < lTimer
                    Loop

                    bb = 4
                    .Write(strTmp) 'Send request

                    lTimer = VB.Timer + 0.5

                    ' Only 0.5 s is allowed for the short acknowledgement, whatever TimeOut is.
                    Do While VB.Timer < lTimer
                        If .BytesToRead > 6 Then Exit Do
                    Loop

                    Rxd = .ReadExisting() 'Read the response


                    ' The reply must equal TXD exactly, and the port is closed before the cases
                    ' below are told apart. TXD without its CR LF means the instrument sends no
                    ' line endings, and a message box asks the user to turn them on. An empty
                    ' reply maps to bb 1 and anything else to bb 2.
                    If Rxd <> TXD Then

                        .Close()

                        If Rxd = Left(TXD, 5) Then
                            MsgBox("Set CR LF ON in TS!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        ElseIf Rxd = "" Then
                            bb = 1
                            GoTo DoError
                        Else
                            bb = 2
                            GoTo DoError
                        End If

                    End If

                    'Give TS time to compute
                    lTimer = VB.Timer + 0.2
                    Do While VB.Timer < lTimer
                    Loop

                    'Send the measure command
                    bb = 5
                    .Write("C067" & Chr(3) & Chr(13) & Chr(10))

                    lTimer = VB.Timer + TimeOut

                    ' The acknowledgement of the measure command may take up to TimeOut seconds.
                    Do While VB.Timer < lTimer
                        If .BytesToRead > 6 Then Exit Do
                    Loop

                    Rxd = .ReadExisting() 'Read the response

                    If Rxd <> TXD Then
                        If Rxd = "" Then
                            bb = 1
                        Else
                            bb = 2
                        End If
                        GoTo DoError
                    End If

                    lTimer = VB.Timer + TimeOut
                    bb = 10
                    ' The data block must exceed 26 bytes in Mode 0 or 50 bytes in other Modes.
                    Do While VB.Timer < lTimer
                        If Mode = 0 Then
                            If .BytesToRead > 26 Then bb = 0 : Exit Do
                        Else
                            If .BytesToRead > 50 Then bb = 0 : Exit Do
                        End If
                    Loop

                    If bb = 10 Then GoTo DoError

                    Rxd = .ReadExisting() 'Read the response

                    If Rxd = "" Then
                        bb = 8
                        GoTo DoError
                    End If

                    'Give TS time to compute
                    lTimer = VB.Timer + 0.2
                    Do While VB.Timer < lTimer
                    Loop

                    'Acknowledge
                    bb = 7
                    ' TXD is written back after the data block has been read. bb 7 names this step
                    ' if the write raises.
                    .Write(TXD)

                    lTimer = VB.Timer + 0.2
                    Do While VB.Timer < lTimer
                    Loop

                    'Close port
                    .Close()
                End With

                ' Mode 0 takes Va from characters 2 to 4 and 5 to 8 joined by a point, and Ha from
                ' 10 to 12 and 13 to 16; characters 10 to 16 "1234567" give "123.4567". Other
                ' Modes take strUnits from character 11 upper-cased, Va from 12 to 18 and Ha from
                ' 20 to 26. D comes from 30 to 36 in Mode 2, or from 4 to 10 in Modes 1 and 5.
                If Mode = 0 Then
                    Ha = Mid(Rxd, 10, 3) & "." & Mid(Rxd, 13, 4)
                    Ha = Fmt(Ha, "##0.0000")
                    Va = Mid(Rxd, 2, 3) & "." & Mid(Rxd, 5, 4)
                    Va = Fmt(Va, "#00.0000")
                Else
                    strUnits = UCase(Mid(Rxd, 11, 1))
                    Ha = Mid(Rxd, 20, 3) & "." & Mid(Rxd, 23, 4)
                    Ha = Fmt(Ha, "##0.0000")
                    Va = Mid(Rxd, 12, 3) & "." & Mid(Rxd, 15, 4)
                    Va = Fmt(Va, "#00.0000")
                    If Mode = 2 Then
                        D = Mid(Rxd, 30, 4) & "." & Mid(Rxd, 34, 3)
                        D = Fmt(D, "###0.000")
                    Else
                        D = Mid(Rxd, 4, 4) & "." & Mid(Rxd, 8, 3)
                        D = Fmt(D, "###0.000")
                    End If
                End If


            ' Models fall into three groups. The first two use the VB file functions on file
            ' number 1 with a device string built from strComPort, and the third uses mySP. A
            ' model in no group returns empty outputs.
            Case "WILD", "LEICA"

                Select Case Trim(strInstModel)
                    Case "TC1000", "TC1600"

                        ' FileOpen gets the port name followed by the line settings. PrintLine and
                        ' LineInput then exchange one line at a time on file 1. FileClose with no
                        ' argument closes every file opened through FileOpen.
                        strTmp = strComPort & ":2400,E,7,1,cs,ds,cd"
                        FileOpen(1, strTmp, OpenMode.Random)

                        'Give TS time to respond
                        lTimer = VB.Timer + 0.2
                        Do While VB.Timer < lTimer
                        Loop

                        Select Case Mode
                            Case 0
                                PrintLine(1, "p" & Chr(13) & Chr(10))
                                Rxd = LineInput(1) 'Ha and Va
                                ' Angles are built as degrees, minutes and seconds with tenths.
                                ' Characters 8 to 15 "12345678" give "123 45 67.8", and Va uses
                                ' characters 24 to 31 the same way.
                                Ha = Mid(Rxd, 8, 3) & " " & Mid(Rxd, 11, 2) & " "
                                Ha = Ha & Mid(Rxd, 13, 2) & "." & Mid(Rxd, 15, 1)
                                Va = Mid(Rxd, 24, 3) & " " & Mid(Rxd, 27, 2) & " "
                                Va = Va & Mid(Rxd, 29, 2) & "." & Mid(Rxd, 31, 1)

                            Case 1, 2

                                'TRX: "U ID1 SD <CR> <LF>"
                                'TXD: "u"+<CR><LF>

                                PrintLine(1, "u" & Chr(13) & Chr(10)) 'Send request
                                Rxd = LineInput(1) 'a and/or SD

                                ' Modes 1 and 2 set only D, from characters 56 to 60 and 61 to 63
                                ' joined by a point. The angle outputs stay empty.
                                D = Mid(Rxd, 56, 5) & "." & Mid(Rxd, 61, 3)


                        End Select

                        FileClose()


                    Case "TC1010", "TC1610", "TC605", "TC605L", "TC805", "TC805L", "TC905", "TC905L"


                        ' Uses the same file-based exchange at 9600 baud. Each Mode sends one GET
                        ' request and reads one line.
                        strTmp = strComPort & ":9600,E,7,1,cs,ds,cd"

                        FileOpen(1, strTmp, OpenMode.Random)

                        'Give TS time to respond
                        lTimer = VB.Timer + 0.2
                        Do While VB.Timer < lTimer
                        Loop

                        Select Case Mode
                            Case 0
                                PrintLine(1, "GET/M/WI21/WI22" & Chr(13) & Chr(10)) 'Send request 
                                Rxd = LineInput(1) 'Read the response

                                'Reply: 21.235.1239.1<CR><LF>  TC1000, TC1600
                                'Reply: 21.235 1239.1<CR><LF>  TC1010, TC1610, TC605, TC605L, TC805,
                                '                    TC805L, TC905, TC905L

                                Ha = Mid(Rxd, 8, 3) & " " & Mid(Rxd, 11, 2) & " "
                                Ha = Ha & Mid(Rxd, 13, 2) & "." & Mid(Rxd, 15, 1)
                                Va = Mid(Rxd, 24, 3) & " " & Mid(Rxd, 27, 2) & " "
                                Va = Va & Mid(Rxd, 29, 2) & "." & Mid(Rxd, 31, 1)

                            Case 1
                                PrintLine(1, "GET/M/WI31" & Chr(13) & Chr(10)) 'Send request

                                ' The line read here gives D from characters 8 to 12 and 13 to 15,
                                ' so "12345" and "678" become "12345.678". No Fmt call is made on
                                ' this path, nor in Mode 2 below.
                                Rxd = LineInput(1) 'Read the response

                                'Reply: 21.235 1239.120500<CR><LF>  TC1010, TC1610, TC605, TC605L, TC805,
                                '                    TC805L, TC905, TC905L

                                D = Mid(Rxd, 8, 5) & "." & Mid(Rxd, 13, 3)

                            Case 2
                                PrintLine(1, "GET/M/WI32" & Chr(13) & Chr(10)) 'Send request

                                Rxd = LineInput(1) 'Read the response

                                D = Mid(Rxd, 8, 5) & "." & Mid(Rxd, 13, 3)

                        End Select

                        FileClose()


                    ' Runs at 9600 baud, even parity, 7 data bits and 1 stop bit through mySP.
                    ' Mode 0 waits a fixed 1.5 s and parses according to how the reply begins.
                    ' Modes 1 and 2 wait for the full reply and parse 16-character words: the
                    ' first two characters name the value and the sixth gives its unit.
                    Case "TDM5005", "TC2003"

                        'Initialize COM port for 9600 leica
                        With mySP
                            .PortName = strComPort
                            .BaudRate = 9600
                            .Parity = Parity.Even
                            .DataBits = 7
                            .StopBits = StopBits.One
                            .Open()

                            'Give TS time to respond
                            lTimer = VB.Timer + 0.2
                            Do While VB.Timer < lTimer
                            Loop

                            Select Case Mode
                                Case 0

                                    strTmp = "GET/M/WI21/WI22" & Chr(13) & Chr(10) 'Request Hz and V
                                    .Write(strTmp) 'Send request
                                    lTimer = VB.Timer + 1.5
                                    Do While VB.Timer < lTimer
                                    Loop


                                    Rxd = .ReadExisting()

                                    'Close port
                                    .Close()
                                    ' DoEvents lets the UI handle queued messages after the long
                                    ' busy wait; the port is already closed here.
                                    Application.DoEvents()

                                    '"21.235 12.12.01"

                                    'TC1000,TC1600: "21.235.12.12"
                                    'TC1010, TC605, TC605L, TC805, TC805L, TC905, TC905L: "21.235 12.12"
                                    'TC2003: "21.2.12.12"

                                    If Left(Rxd, 2) = "21" Then
                                        ' A reply starting with "21" is read at the same fixed
                                        ' positions used by the file-based groups.
                                        Ha = Mid(Rxd, 8, 3) & " " & Mid(Rxd, 11, 2) & " "
                                        Ha = Ha & Mid(Rxd, 13, 2) & "." & Mid(Rxd, 15, 1)
                                        Va = Mid(Rxd, 24, 3) & " " & Mid(Rxd, 27, 2) & " "
                                        Va = Va & Mid(Rxd, 29, 2) & "." & Mid(Rxd, 31, 1)
                                    ElseIf Left(Rxd, 3) = "*21" Then
                                        '*21.2.12.12  Break in comm
                                        Ha = Mid(Rxd, 17, 3) & " " & Mid(Rxd, 20, 2) & " "
                                        ' For a reply starting with "*21", Ha comes from
                                        ' characters 17 to 24 and Va from 41 to 48, in the same
                                        ' degrees, minutes and seconds layout.
                                        Ha = Ha & Mid(Rxd, 22, 2) & "." & Mid(Rxd, 24, 1)
                                        Va = Mid(Rxd, 41, 3) & " " & Mid(Rxd, 44, 2) & " "
                                        Va = Va & Mid(Rxd, 46, 2) & "." & Mid(Rxd, 48, 1)
                                    ElseIf Mid(Rxd, 26, 2) = "22" Then
                                        '.1001.1*21.2.12.12.22.1.12.52.0
                                        'Break detected
                                        Va = Mid(Rxd, 41, 3) & " " & Mid(Rxd, 44, 2) & " "
                                        ' When characters 26 and 27 are "22", only Va is set, from
                                        ' characters 41 to 48, and Ha stays empty.
                                        Va = Va & Mid(Rxd, 46, 2) & "." & Mid(Rxd, 48, 1)
                                    ElseIf Rxd = "" Then  'No comm
                                        bb = 8

                                        GoTo DoError

                                    Else
                                        If Left(Rxd, 1) = "@" Then
                                            ' WildError takes its parameter ByRef, so it also
                                            ' strips CR LF from Rxd itself.
                                            ErrMsg = WildError(Rxd)

                                        End If
                                    End If



                                Case 1, 2
                                    If Mode = 1 Then
                                        strTmp = "GET/M/WI21/WI22/WI31" & Chr(13) & Chr(10) 'Request Hz and V and SD
                                        '"21.235 1239.120500" from TC1010...
                                    Else
                                        strTmp = "GET/M/WI21/WI22/WI32" & Chr(13) & Chr(10) 'Request Hz and V and HD
                                    End If

                                    .Write(strTmp) 'Send request
                                    lTimer = VB.Timer + TimeOut
                                    bb = 10
                                    Do While VB.Timer < lTimer
                                        ' More than 71 bytes end the wait. For the model named in
                                        ' the next test, exactly 50 bytes also end it, and
                                        ' strInstModel is compared untrimmed there. After the
                                        ' loop, any count above 49 clears bb, so a reply that grew
                                        ' past 49 bytes during the final pass still counts as
                                        ' received.
                                        If .BytesToRead > 71 Then bb = 0 : Exit Do

                                        'If instument is tc2003 then maxbytestoread > 49
                                        If strInstModel = "TC2003" And .BytesToRead = 50 Then bb = 0 : Exit Do
                                        'TC2003 returns "*21.2.12.15.151.5.0.360000.12345"

                                    Loop

                                    'TC2003 returns "*21.2.12.15.151.5.0.360000.12345*21.2.12.15.151.5.0.360000.12345"
                                    If .BytesToRead > 49 Then bb = 0

                                    'Give TS time to compute
                                    lTimer = VB.Timer + 0.2
                                    Do While VB.Timer < lTimer
                                    Loop

                                    Rxd = .ReadExisting() 'Read the response

                                    'Close port
                                    .Close()
                                    Application.DoEvents()

                                    ' bb is tested only after reading and closing, so on a timeout
                                    ' the port is already closed and Rxd holds any partial reply.
                                    If bb = 10 Then GoTo DoError

                                    '"21.235 1239.120500"

                                    'TC1000,1600: 21.235.1234.120500
                                    'TC1010 etc  21.235 1239.120500
                                    'TC2003: "21.235.1234.120500"
                                    If Left(Rxd, 1) = "?" Then
                                        ' Up to two leading "?" characters are removed before the
                                        ' error check and the word split.
                                        Rxd = Mid(Rxd, 2)
                                    End If
                                    If Left(Rxd, 1) = "?" Then
                                        Rxd = Mid(Rxd, 2)
                                    End If

                                    ' An "@" reply is returned raw in ErrMsg, and the call ends
                                    ' here before parsing, space formatting and the final ErrMsg
                                    ' clearing.
                                    If Left(Rxd, 1) = "@" Then
                                        ErrMsg = Rxd
                                        Exit Sub
                                    End If
                                    ' A reply under 50 characters is cut into three 16-character
                                    ' words at positions 1, 17 and 33. A longer reply skips its
                                    ' first 16 characters and takes the words at 17, 33 and 49.
                                    If Len(Rxd) < 50 Then ' older wild instruments
                                        hStr = Left(Rxd, 16)
                                        vStr = Mid(Rxd, 17, 16)
                                        dstr = Mid(Rxd, 33, 16)
                                    Else ' LR Leica could have serial number too,690415, 22 chars long
                                        hStr = Mid(Rxd, 17, 16)
                                        vStr = Mid(Rxd, 33, 16)
                                        dstr = Mid(Rxd, 49, 16)
                                    End If


                                    'RXD "21.235 1239.120500" from TC1010...


                                    If Left(hStr, 2) = "21" Then
                                        ' The word's sixth character picks the conversion. Take
                                        ' the word "21.102+12345678 ". Unit 2 reads 123.45678 and
                                        ' multiplies it by 0.9, giving 111.111102, before
                                        ' DegToDMS. Unit 3 passes 123.45678 unchanged. Unit 4
                                        ' formats characters 8 to 15 directly as "123 45 67.8".
                                        ' Unit 5 reads 1234.5678 and multiplies it by 0.05625,
                                        ' giving about 69.444439. Any other digit leaves Ha empty.
                                        Select Case Mid(hStr, 6, 1) 'Units 2 ang dd, 3 dms, 4 mils, 5 gons
                                            Case "2"
                                                Rdng = Val(Mid(hStr, 8, 3) & "." & Mid(hStr, 11, 5)) * 0.9 'convert dds to degrees
                                                DegToDMS(Rdng, Ha, 2, 1, False, True)
                                            Case "3"
                                                Rdng = Val(Mid(hStr, 8, 3) & "." & Mid(hStr, 11, 5)) 'unit is decimal degrees already
                                                DegToDMS(Rdng, Ha, 2, 1, False, True)
                                            Case "4"
                                                Ha = Mid(hStr, 8, 3) & " " & Mid(hStr, 11, 2) & " " & Mid(hStr, 13, 2) & "." & Mid(hStr, 15, 1)
                                            Case "5"
                                                Rdng = Val(Mid(hStr, 8, 4) & "." & Mid(hStr, 12, 4)) * 0.05625      ' gons to degrees
                                                DegToDMS(Rdng, Ha, 2, 1, False, True)
                                        End Select
                                    End If

                                    ' The vertical word uses the same layout and the same unit
                                    ' conversions, keyed by "22".
                                    If Left(vStr, 2) = "22" Then
                                        Select Case Mid(vStr, 6, 1) 'Units 2 ang dd, 3 dms, 4 mils, 5 gons
                                            Case "2"
                                                Rdng = Val(Mid(vStr, 8, 3) & "." & Mid(vStr, 11, 5)) * 0.9 'convert dds to degrees
                                                DegToDMS(Rdng, Va, 2, 1, False, True)
                                            Case "3"
                                                Rdng = Val(Mid(vStr, 8, 3) & "." & Mid(vStr, 11, 5)) 'unit IS decimal degrees already
                                                DegToDMS(Rdng, Va, 2, 1, False, True)
                                            Case "4"
                                                Va = Mid(vStr, 8, 3) & " " & Mid(vStr, 11, 2) & " " & Mid(vStr, 13, 2) & "." & Mid(vStr, 15, 1)
                                            Case "5"
                                                Rdng = Val(Mid(vStr, 8, 4) & "." & Mid(vStr, 12, 4)) * 0.05625      ' gons to degrees
                                                DegToDMS(Rdng, Va, 2, 1, False, True)

                                        End Select
                                    End If  ' no break if 22


                                    ' Word id "31" or "32" matches the WI31 or WI32 request. Units
                                    ' 6 and 8 set strUnits "M" and unit 7 sets "F". Units 6 and 7
                                    ' read characters 8 to 11 and 12 to 15, so "00123456" gives
                                    ' "0012.3456". Unit 8 reads only 8 to 10 before the point and
                                    ' skips character 11, giving "001.3456".
                                    If Left(dstr, 2) = "31" Or Left(dstr, 2) = "32" Then
                                        'get distance
                                        Select Case Mid(dstr, 6, 1) 'Units 6 meters, 7 feet, 8 international feet
                                            Case "6"
                                                strUnits = "M"

                                                D = Mid(dstr, 8, 4) & "." & Mid(dstr, 12, 4)
                                                D = Fmt(D, "###0.0000")
                                            Case "7"
                                                strUnits = "F"

                                                D = Mid(dstr, 8, 4) & "." & Mid(dstr, 12, 4)
                                                D = Fmt(D, "###0.0000")
                                            Case "8"
                                                strUnits = "M"

                                                D = Mid(dstr, 8, 3) & "." & Mid(dstr, 12, 4)
                                                D = Fmt(D, "###0.0000")
                                        End Select
                                    End If


                            End Select

                            .Close()

                        End With

                        FileClose()

                End Select


            ' Modes 0, 1 and 2 choose an SMO mode command. Any other Mode returns before the port
            ' is opened, with outputs cleared and ErrMsg left as the caller passed it. The port
            ' runs at 1200 baud, odd parity, 7 data bits and 2 stop bits.
            Case "ZEISS"

                Select Case Mode
                    Case 0
                        strTmp = "SMO/ M02;" & Chr(13) & Chr(10)
                    Case 1
                        strTmp = "SMO/ M01;" & Chr(13) & Chr(10)
                    Case 2
                        strTmp = "SMO/ M06;" & Chr(13) & Chr(10)
                    Case Else
                        Exit Sub
                End Select

                With mySP
                    .PortName = strComPort
                    .BaudRate = 1200
                    .Parity = Parity.Odd
                    .DataBits = 7
                    .StopBits = StopBits.Two
                    .Open()

                    ' GetZeissAnswer sets bb to 0, 1 or 2, and any nonzero value ends the call
                    ' through DoError. When it sets 1 it has already closed the port.
                    GetZeissAnswer(strTmp, Rxd, TimeOut, bb)
                    If bb > 0 Then GoTo DoError

                    ' S14 goes through the helper twice, and each time needs an A or Q answer to
                    ' continue.
                    strTmp = "S14" & Chr(13) & Chr(10)
                    GetZeissAnswer(strTmp, Rxd, TimeOut, bb)
                    If bb > 0 Then GoTo DoError

                    lTimer = VB.Timer + TimeOut
                    GetZeissAnswer(strTmp, Rxd, TimeOut, bb)
                    If bb > 0 Then GoTo DoError

                    lTimer = VB.Timer + TimeOut

                    ' A further reply of more than 2 bytes is awaited, and after CR LF removal it
                    ' must be exactly "A". The test is made on whatever Rxd holds when the wait
                    ' ends.
                    Do While VB.Timer < lTimer
                        If .BytesToRead > 2 Then
                            Rxd = .ReadExisting()
                            Rxd = Replace(Rxd, Chr(13) & Chr(10), "")
                            Exit Do
                        End If
                    Loop
                    'Should be an "A"
                    If Rxd <> "A" Then bb = 2 : GoTo DoError

                    ' Give TS time to respond
                    lTimer = VB.Timer + 0.2
                    Do While VB.Timer < lTimer
                    Loop

                    strTmp = "B" & Chr(13) & Chr(10)
                    .Write(strTmp)

                    bb = 10
                    ' The deadline counts from lTimer of the 0.2 s pause above, so it ends TimeOut
                    ' seconds after that pause was due to finish. Mode 0 accepts the result once
                    ' more than 34 bytes are buffered, and every Mode accepts it once more than 49
                    ' are.
                    Do While VB.Timer - lTimer < TimeOut
                        If .BytesToRead > 34 And Mode = 0 Then
                            Rxd = .ReadExisting()
                            Rxd = Replace(Rxd, Chr(13) & Chr(10), "")
                            bb = 0
                            Exit Do
                        End If

                        If .BytesToRead > 49 Then
                            Rxd = .ReadExisting()
                            Rxd = Replace(Rxd, Chr(13) & Chr(10), "")
                            bb = 0
                            Exit Do
                        End If

                    Loop

                    If bb = 10 Then GoTo DoError

                    lTimer = VB.Timer + 0.2
                    Do While VB.Timer < lTimer
                    Loop

                    ' Q is written directly rather than through the helper, and only a 0.2 s pause
                    ' follows before closing.
                    strTmp = "Q" & Chr(13) & Chr(10)
                    .Write(strTmp)

                    lTimer = VB.Timer + 0.2
                    Do While VB.Timer < lTimer
                    Loop


                    'Close port
                    .Close()
                End With

                ' Positions count characters after CR LF removal. Mode 0 takes Ha from 15 to 22
                ' and Va from 26 to 33. Modes 1 and 2 take D from 19 to 27, Ha from 30 to 37 and
                ' Va from 41 to 48, each with semicolons removed before Fmt so that a separator
                ' caught in the slice is dropped.
                Select Case Mode
                    Case 0
                        Ha = Mid(Rxd, 15, 8)
                        Ha = Fmt(Ha, "##0.0000")
                        Va = Mid(Rxd, 26, 8)
                        Va = Fmt(Va, "#00.0000")
                        D = ""
                        'Recording format s 143 to avoid leading zeros on hz
                        'incorrect tilt correction 0.3   2.101;12.70662;112.22935;-0.000007;0.999983;0.005871;0;0;10000
                    Case 1, 2
                        Ha = Mid(Rxd, 30, 8)
                        Ha = Replace(Ha, ";", "")
                        Ha = Fmt(Ha, "##0.0000")
                        Va = Mid(Rxd, 41, 8)
                        Va = Replace(Va, ";", "")
                        Va = Fmt(Va, "#00.0000")
                        D = Mid(Rxd, 19, 9)
                        D = Replace(D, ";", "")
                        D = Fmt(D, "###0.0000")
                End Select

                If D <> "" Then
                    ' Units are set only when D is non-empty: "1" sets "M", "2" sets "F", and
                    ' anything else leaves strUnits as passed in. With Option Strict Off the
                    ' one-character string is compared as a number.
                    If Mid(Rxd, 7, 1) = 1 Then strUnits = "M"
                    If Mid(Rxd, 7, 1) = 2 Then strUnits = "F"
                End If
        End Select

        ' Only when NumDec(Ha, True) returns 4 are Ha and Va reshaped: the point becomes a space,
        ' and another space follows the next two digits, so "123.4530" becomes "123 45 30". Va is
        ' reshaped on the Ha test alone.
        If blnSpcFmt Then
            'Add a space to indicate an area between sec and msec
            'so user can visually see if they have entered seconds correctly
            If NumDec(Ha, True) = 4 Then
                i = InStr(Ha, ".")
                Ha = Left(Ha, i - 1) & " " & Mid(Ha, i + 1, 2) & " " & Mid(Ha, i + 3)
                i = InStr(Va, ".")
                Va = Left(Va, i - 1) & " " & Mid(Va, i + 1, 2) & " " & Mid(Va, i + 3)
            End If
        End If

        strMa = Ha
        strMv = Va

        ' A normal return clears bb and ErrMsg.
        bb = 0
        ErrMsg = ""
        Exit Sub

' Reached by GoTo with bb naming the failed stage, or by an exception through On Error. Codes 1 to
' 12 map to fixed texts. Any other bb, including 0, reports Err.Description followed by the raw
' reply. Code 12 returns at once; every other code first closes the port if it is still open.
DoError:
        Select Case bb
            Case 1
                ErrMsg = "No response.  Check instrument mode or connection"
            Case 2
                ErrMsg = "Error received from instrument"
            Case 3
                ErrMsg = "Unable to open com port"
            Case 4
                ErrMsg = "Mode set command ignored by instrument"
            Case 5
                ErrMsg = "Measure command ignored by instrument"
            Case 6
                ErrMsg = "Send data command ignored by instrument"
            Case 7
                ErrMsg = "Acknowledge command ignored by instrument"
            Case 8
                ErrMsg = "No data received from instrument"
            Case 9
                ErrMsg = "No instrument selected"
            Case 10
                ErrMsg = "Timed out waiting for data"
            Case 11
                ErrMsg = "Zero set command ignored by instrument"
            Case 12
                ErrMsg = "Unable to close com port"
                Exit Sub
            Case Else
                ErrMsg = Err.Description & vbCrLf & Rxd
        End Select

        If mySP.IsOpen Then mySP.Close()

    End Sub


    ''' <summary>
    ''' Sends a per-make command sequence over mySP, several branches of which are commented as
    ''' setting Hz to zero, with the same port settings per make as GetHVD. Most branches only wait
    ''' fixed times, and only some inspect what comes back. ErrMsg is written only on failure paths,
    ''' so after success it keeps whatever the caller passed in.
    ''' </summary>
    Public Sub SetZero(ByRef TimeOut As Short, ByRef ErrMsg As String)

        ' The same acknowledgement string as in GetHVD, compared against in one branch below.
        Dim TXD As String = Chr(6) & "006" & Chr(3) & Chr(13) & Chr(10)
        Dim Rxd As String = ""
        Dim bb As Short
        Dim Op As String = ""
        Dim lTimer As Single
        Dim tstr As String = ""

        ' Exceptions jump to DoError. bb is set to 3 just below, and only one branch moves it on.
        ' In the other branches any exception, not only a failed Open, is therefore reported as
        ' "Unable to open com port".
        On Error GoTo DoError

        'Set pointer for error display
        bb = 3

        'Note  Instrument manufacturers names [Svar]
        '  0       TRIMBLE
        '  2       LEITZ
        '  3       MANUAL
        '  4       NIKON
        '  5       PENTAX
        '  6       TOPCON
        '  7       WILD
        '  11       ZEISS

        Select Case Trim(strInstMake)

            ' Pending input is read into Op and followed by a 1 s wait. Then "WG,21=0" with CR is
            ' written, and the code waits 3 s without reading any reply.
            Case "TRIMBLE"
                'Initialize COM port for trimble 9600

                With mySP
                    .PortName = strComPort
                    .BaudRate = 9600
                    .Parity = Parity.None
                    .DataBits = 8
                    .StopBits = StopBits.One
                    .Open()
                    If .BytesToRead > 0 Then
                        Op = .ReadExisting
                        lTimer = VB.Timer
                        Do While VB.Timer - lTimer < 1
                        Loop
                    End If

                    'Set Hz to zero
                    tstr = "WG,21=0" & Chr(13)
                    .Write(tstr)

                    lTimer = VB.Timer + 3
                    Do While VB.Timer < lTimer
                    Loop

                    'Close port
                    .Close()
                End With

            ' Unlike the matching Case in GetHVD, only one make name is listed. A single
            ' CR-terminated command is written, followed by a 1.5 s wait with no reply read.
            Case "LEITZ"

                'Turn laser on
                tstr = "Xh" & Chr(13)
                With mySP
                    .PortName = strComPort
                    .BaudRate = 1200
                    .Parity = Parity.None
                    .DataBits = 8
                    .StopBits = StopBits.One
                    .Open()

                    'Turn laser on

                    .Write(tstr)
                    lTimer = VB.Timer + 1.5
                    Do While VB.Timer < lTimer
                    Loop

                    'Close port
                    .Close()

                End With


            ' A one-character command is written, and up to TimeOut seconds are allowed for more
            ' than 2 bytes. After a 0.5 s pause, "p=0" is written. The second wait reuses lTimer
            ' from that pause, which was set 0.5 s ahead, so it runs until TimeOut seconds after
            ' the pause ended. Both replies are read into Op and ignored.
            Case "PENTAX"
                'Pentax Totals Stations

                '5.	Hz release
                'Send Chr(114)
                'Response = Chr(13) & Chr(114)

                '11. Zero set
                'Send Chr(116) 
                'Response = Chr(13) & Chr(116) 

                With mySP
                    .PortName = strComPort
                    .BaudRate = 1200
                    .Parity = Parity.None
                    .DataBits = 8
                    .StopBits = StopBits.One
                    .Open()

                    lTimer = VB.Timer + 0.2
                    Do While VB.Timer < lTimer
                    Loop

                    ' Switch on the laser for laser plumbing
                    .Write("l")
                    'wait for response
                    lTimer = VB.Timer
                    Do While VB.Timer - lTimer < TimeOut
                        If .BytesToRead > 2 Then Exit Do
                    Loop
                    Op = .ReadExisting() ' read and ignore response

                    'wait another half second
                    lTimer = VB.Timer + 0.5
                    Do While VB.Timer < lTimer
                    Loop

                    ' Initiate zenith reading by adr 23, variable page = 0
                    .Write("p=0")
                    Do While VB.Timer - lTimer < TimeOut
                        If .BytesToRead > 2 Then Exit Do
                    Loop
                    Op = .ReadExisting() ' read and ignore response

                    .Close()

                End With

            Case "WILD", "LEICA"

                Select Case Trim(strInstModel)
                    ' Only the one listed model is handled. Any other model returns at once with
                    ' ErrMsg unchanged.
                    Case "TDM5005"

                        With mySP
                            .PortName = strComPort
                            .BaudRate = 9600
                            .Parity = Parity.Even
                            .DataBits = 7
                            .StopBits = StopBits.One
                            .Open()

                            lTimer = VB.Timer + 0.9
                            Do While VB.Timer < lTimer
                            Loop

                            'Set Hz to zero
                            tstr = "PUT/21...4+00000000 " & Chr(13) & Chr(10)
                            ' After a 0.9 s settle the PUT command is written, and 3 s pass before
                            ' the reply is read.
                            .Write(tstr)

                            lTimer = VB.Timer + 3
                            Do While VB.Timer < lTimer
                            Loop

                            Op = .ReadExisting() 'Read the response

                            'Close port
                            .Close()
                            Application.DoEvents()

                            ' With CR LF removed, "@W100" becomes "Instrument busy.". Any other
                            ' reply starting with W or @ is returned raw, and other replies leave
                            ' ErrMsg untouched.
                            Op = Replace(Op, Chr(13) & Chr(10), "")
                            If Op = "@W100" Then
                                ErrMsg = "Instrument busy."
                            ElseIf Left(Op, 1) = "W" Or Left(Op, 1) = "@" Then
                                ErrMsg = Op
                            End If

                        End With

                    Case Else
                        Exit Sub
                End Select

            ' Writes one command, waits up to TimeOut for more than 7 bytes and reads the reply
            ' into Op without checking it. It then pauses 0.2 s and closes.
            Case "NIKON"

                'Nikon Total Stations
                '4800, 8, n, 1, Both ends CR.  DR100 USES LF

                ''***DR200***

                'Initialize COM port for 4800 nikon
                With mySP
                    .PortName = strComPort
                    .BaudRate = 4800
                    .Parity = Parity.None
                    .DataBits = 8
                    .StopBits = StopBits.One

                    .Open()

                    'First turn on laser and distance
                    tstr = ""
                    .Write(tstr) 'Turn on laser

                    lTimer = VB.Timer
                    Do While VB.Timer - lTimer < TimeOut  'Set a timeout
                        If .BytesToRead > 7 Then Exit Do
                    Loop

                    Op = .ReadExisting() 'Read the response

                    'Give nikon time to respond
                    lTimer = VB.Timer + 0.2
                    Do While VB.Timer < lTimer
                    Loop


                    'Close port
                    .Close()
                End With

            ' Runs a two-step exchange at 1200 baud, even parity, 7 data bits and 1 stop bit. Each
            ' step must be answered by exactly TXD within 0.5 s. A first reply equal to TXD
            ' without CR LF shows the message box and the sequence carries on. Any other first
            ' mismatch goes to DoError with bb 4.
            Case "TOPCON"

                TXD = Chr(6) & "006" & Chr(3) & Chr(13) & Chr(10)
                tstr = "J074" & Chr(3) & Chr(13) & Chr(10)
                'Initialize COM port for 1200 topcon
                With mySP
                    .PortName = strComPort
                    .BaudRate = 1200
                    .Parity = Parity.Even
                    .DataBits = 7
                    .StopBits = StopBits.One
                    .Open()

                    lTimer = VB.Timer + 0.5
                    Do While VB.Timer < lTimer
                    Loop

                    bb = 4
                    .Write(tstr) 'Send request

                    lTimer = VB.Timer + 0.5

                    Do While VB.Timer < lTimer
                        If .BytesToRead > 6 Then Exit Do
                    Loop

                    Op = .ReadExisting() 'Read the response

                    If Op <> TXD Then

                        'Since the Topcon Hiper GPS receiver uses the same com port as the
                        'Topcon Total station, set CR LF on Hiper GPS to ON
                        .Close()

                        If Op = Left(TXD, 5) Then
                            MsgBox("Set CR LF ON in TS!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Else
                            GoTo DoError
                        End If

                    End If

                    lTimer = VB.Timer + 0.2
                    Do While VB.Timer < lTimer
                    Loop
                    bb = 11
                    .Write("J+0d053" & Chr(3) & Chr(13) & Chr(10))

                    lTimer = VB.Timer + 0.5

                    Do While VB.Timer < lTimer
                        If .BytesToRead > 6 Then Exit Do
                    Loop

                    ' bb moves to 2 before the read, so a mismatched second reply is reported as
                    ' an instrument error.
                    bb = 2
                    Op = .ReadExisting() 'Read the response

                    If Op <> TXD Then GoTo DoError

                    lTimer = VB.Timer + 0.2
                    Do While VB.Timer < lTimer
                    Loop


                    ' bb 12 covers Close, and a 1 s pause follows the close before returning.
                    bb = 12
                    'Close port
                    .Close()

                    lTimer = VB.Timer + 1
                    Do While VB.Timer < lTimer
                    Loop
                End With


            ' Each step goes through GetZeissAnswer, which resends on R or W and closes the port
            ' itself when it returns 1. The early Exit Sub therefore leaves the port closed, with
            ' ErrMsg not set. An E answer (bb 2) does not stop the sequence, and the answer to the
            ' final mode command is not tested. The order is M05, S14, a 2 s wait, S11, S14, S14
            ' twice, S11, M02 and a last S14.
            Case "ZEISS"
                ''TXD: "S14"+<CR><LF>

                'RES: "A"+<CR><LF>
                'TXD: "B"+<CR><LF>
                'RES1: "<h><v><d><CR><LF>"
                'RES2: "<h><v><d><CR><LF>" (Result additionally stored in ATP)
                'TXD: "Q"+<CR><LF>

                'TXD: "SMO/ M05;"<CR><LF>


                ' ~  2*11*70.123*58.321*-500*4*3*1234;
                'TXD: "S14"+<CR><LF>
                With mySP
                    .PortName = strComPort
                    .BaudRate = 1200
                    .Parity = Parity.Odd
                    .DataBits = 7
                    .StopBits = StopBits.Two
                    .Open()

                    tstr = "SMO/ M05;" & Chr(13) & Chr(10)
                    GetZeissAnswer(tstr, Op, TimeOut, bb)
                    If bb = 1 Then Exit Sub

                    tstr = "S14" & Chr(13) & Chr(10)
                    GetZeissAnswer(tstr, Op, TimeOut, bb)
                    If bb = 1 Then Exit Sub

                    lTimer = VB.Timer + 2
                    Do While VB.Timer < lTimer
                        'wait 2 seconds
                    Loop

                    tstr = "S11" & Chr(13) & Chr(10)
                    GetZeissAnswer(tstr, Op, TimeOut, bb)
                    If bb = 1 Then Exit Sub


                    tstr = "S14" & Chr(13) & Chr(10)
                    GetZeissAnswer(tstr, Op, TimeOut, bb)
                    If bb = 1 Then Exit Sub

                    tstr = "S14" & Chr(13) & Chr(10)
                    ' S14 is written directly and then again through the helper, so the instrument
                    ' receives it twice. Op is cleared first, so a silent instrument leaves Op
                    ' empty and the helper returns 1.
                    .Write(tstr)
                    Op = ""
                    GetZeissAnswer(tstr, Op, TimeOut, bb)
                    If bb = 1 Then Exit Sub

                    tstr = "S11" & Chr(13) & Chr(10)
                    GetZeissAnswer(tstr, Op, TimeOut, bb)
                    If bb = 1 Then Exit Sub


                    tstr = "SMO/ M02;" & Chr(13) & Chr(10)
                    GetZeissAnswer(tstr, Op, TimeOut, bb)

                    tstr = "S14" & Chr(13) & Chr(10)
                    GetZeissAnswer(tstr, Op, TimeOut, bb)
                    If bb = 1 Then Exit Sub

                    'Close port
                    .Close()
                End With
        End Select

        Exit Sub

' Uses the same message table as GetHVD. Here code 12 does not return early, so the port check
' below always runs, and the default case appends Op, the last reply read.
DoError:
        Select Case bb
            Case 1
                ErrMsg = "No response.  Check instrument mode or connection"
            Case 2
                ErrMsg = "Error received from instrument"
            Case 3
                ErrMsg = "Unable to open com port"
            Case 4
                ErrMsg = "Mode set command ignored by instrument"
            Case 5
                ErrMsg = "Measure command ignored by instrument"
            Case 6
                ErrMsg = "Send data command ignored by instrument"
            Case 7
                ErrMsg = "Acknowledge command ignored by instrument"
            Case 8
                ErrMsg = "No data received from instrument"
            Case 9
                ErrMsg = "No instrument selected"
            Case 10
                ErrMsg = "Timed out waiting for data"
            Case 11
                ErrMsg = "Zero set command ignored by instrument"
            Case 12
                ErrMsg = "Unable to close com port"
            Case Else
                ErrMsg = Err.Description & vbCrLf & Op
        End Select

        If mySP.IsOpen Then mySP.Close()


    End Sub


    ''' <summary>
    ''' Sends a per-make command sequence over mySP with the same branch layout and port settings as
    ''' SetZero. Replies are checked only in one make's branch and through GetZeissAnswer in
    ''' another. ErrMsg is written only on failure paths, so after success it keeps whatever the
    ''' caller passed in.
    ''' </summary>
    Public Sub SwitchDistUnits(ByRef TimeOut As Short, ByRef Units As String, ByRef ErrMsg As String)
        'Adapted from WILD TC1000 Profile

        'Note  Serial ports [Svar]
        '  0       NOT ASSIGNED
        '  1       COM1:
        '  2       COM2:
        '  3       COM3:
        '  4       COM4:

        'Note  Transmission speed (band	rate) [Svar]
        '  0       1200 Bd
        '  1       2400 Bd
        '  2       9600 Bd

        'Note  Dataformat [Svar]	
        '  0       Trimble
        '  1       GSI

        'Note  Parity [Svar]
        '  0       NONE
        '  1       EVEN
        '  2       ODD

        'Note  Data bits [Svar]
        '  0       7 Data bits
        '  1       8 Data bits

        'Note  Stop bits [Svar]
        '  0       1 Stop bit
        '  1       2 Stop bits

        'Note  CR/LF [Svar]
        '  0       CR
        '  1       CR/LF


        Dim TXD As String = Chr(6) & "006" & Chr(3) & Chr(13) & Chr(10)
        Dim Rxd As String = ""
        Dim bb As Short
        Dim Op As String = ""
        Dim lTimer As Single
        Dim tstr As String = ""

        On Error GoTo DoError

        'Set pointer for error display
        bb = 3

        'Note  Instrument manufacturers names [Svar]
        '  0       TRIMBLE
        '  2       LEITZ
        '  3       MANUAL
        '  4       NIKON
        '  5       PENTAX
        '  6       TOPCON
        '  7       WILD
        '  11       ZEISS

        Select Case Trim(strInstMake)

            ' Pending bytes are discarded, then "WG,21=0" with CR is written, and a fixed 3 s
            ' passes without reading a reply.
            Case "TRIMBLE"
                'Initialize COM port for trimble 9600

                With mySP
                    .PortName = strComPort
                    .BaudRate = 9600
                    .Parity = Parity.None
                    .DataBits = 8
                    .StopBits = StopBits.One
                    .Open()
                    If .BytesToRead > 0 Then
                        .DiscardInBuffer()
                        lTimer = VB.Timer
                        Do While VB.Timer - lTimer < 1
                        Loop
                        ''just to clear the com port
                    End If

                    'Set Hz to zero
                    tstr = "WG,21=0" & Chr(13)
                    .Write(tstr)

                    lTimer = VB.Timer + 3
                    Do While VB.Timer < lTimer
                    Loop

                    'Close port
                    .Close()

                End With

            ' Both make names share one CR-terminated command and a 1.5 s wait, with no reply
            ' read.
            Case "LEITZ", "SOKKIA"

                'Set laser on
                tstr = "Xh" & Chr(13)
                With mySP
                    .PortName = strComPort
                    .BaudRate = 1200
                    .Parity = Parity.None
                    .DataBits = 8
                    .StopBits = StopBits.One

                    .Open()

                    .Write(tstr)
                    lTimer = VB.Timer + 1.5
                    Do While VB.Timer < lTimer
                    Loop

                    'Close port
                    .Close()

                End With


            ' Writes one command, waits up to TimeOut for more than 7 bytes, reads the reply into
            ' Op unchecked, pauses 0.2 s and closes.
            Case "NIKON"

                'Nikon Total Stations
                '4800, 8, n, 1, Both ends CR.  DR100 uses LF

                ''***DR200***

                'Initialize COM port for 4800 nikon
                With mySP
                    .PortName = strComPort
                    .BaudRate = 4800
                    .Parity = Parity.None
                    .DataBits = 8
                    .StopBits = StopBits.One

                    .Open()

                    'First turn on laser and distance
                    tstr = ""
                    .Write(tstr) 'Turn on laser

                    lTimer = VB.Timer
                    Do While VB.Timer - lTimer < TimeOut  'Set a timeout
                        If .BytesToRead > 7 Then Exit Do
                    Loop

                    Op = .ReadExisting() 'Read the response

                    'Give nikon time to respond
                    lTimer = VB.Timer + 0.2
                    Do While VB.Timer < lTimer
                    Loop

                    'Close port
                    .Close()
                End With

            ' Uses the same two writes as in SetZero. The second wait again counts from lTimer of
            ' the 0.5 s pause, and both replies are ignored.
            Case "PENTAX"
                'Pentax Totals Stations

                '5.	Hz release
                'Send Chr(114)
                'Response = Chr(13) & Chr(114)

                '11. Zero set
                'Send Chr(116) 
                'Response = Chr(13) & Chr(116) 

                With mySP
                    .PortName = strComPort
                    .BaudRate = 1200
                    .Parity = Parity.None
                    .DataBits = 8
                    .StopBits = StopBits.One
                    .Open()

                    lTimer = VB.Timer + 0.2
                    Do While VB.Timer < lTimer
                    Loop

                    ' Switch on the laser for laser plumbing
                    .Write("l")
                    'wait for response
                    lTimer = VB.Timer
                    Do While VB.Timer - lTimer < TimeOut
                        If .BytesToRead > 2 Then Exit Do
                    Loop
                    Op = .ReadExisting() ' read and ignore response

                    'wait another half second
                    lTimer = VB.Timer + 0.5
                    Do While VB.Timer < lTimer
                    Loop

                    ' Initiate zenith reading by adr 23, variable page = 0
                    .Write("p=0")
                    Do While VB.Timer - lTimer < TimeOut
                        If .BytesToRead > 2 Then Exit Do
                    Loop
                    Op = .ReadExisting() ' read and ignore response

                    .Close()

                End With

            ' Uses the same two-step exchange as in SetZero, each step acknowledged by exactly TXD
            ' within 0.5 s. bb 4 and bb 2 name the first and second mismatch.
            Case "TOPCON"
                tstr = "J074" & Chr(3) & Chr(13) & Chr(10)
                'Initialize COM port for 1200 topcon
                With mySP
                    .PortName = strComPort
                    .BaudRate = 1200
                    .Parity = Parity.Even
                    .DataBits = 7
                    .StopBits = StopBits.One
                    .Open()

                    lTimer = VB.Timer + 0.5
                    Do While VB.Timer < lTimer
                    Loop

                    bb = 4
                    .Write(tstr) 'Send request

                    lTimer = VB.Timer + 0.5

                    Do While VB.Timer < lTimer
                        If .BytesToRead > 6 Then Exit Do
                    Loop

                    Op = .ReadExisting() 'Read the response

                    If Op <> TXD Then

                        'Since the Topcon Hiper GPS receiver uses the same com port as the
                        'Topcon Total station, set CR LF on Hiper GPS to ON
                        .Close()

                        If Op = Left(TXD, 5) Then
                            MsgBox("Set CR LF ON in TS!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Else
                            GoTo DoError
                        End If

                    End If

                    lTimer = VB.Timer + 0.2
                    Do While VB.Timer < lTimer
                    Loop
                    bb = 11
                    .Write("J+0d053" & Chr(3) & Chr(13) & Chr(10))

                    lTimer = VB.Timer + 0.5

                    Do While VB.Timer < lTimer
                        If .BytesToRead > 6 Then Exit Do
                    Loop

                    bb = 2
                    Op = .ReadExisting() 'Read the response

                    If Op <> TXD Then GoTo DoError

                    lTimer = VB.Timer + 0.2
                    Do While VB.Timer < lTimer
                    Loop


                    bb = 12
                    'Close port
                    .Close()

                    lTimer = VB.Timer + 1
                    Do While VB.Timer < lTimer
                    Loop
                End With

            ' The order is SMO/ U04;, S14, a 3 s wait, S14, S11, SMO/ M02; with its answer not
            ' tested, and a last S14. An answer that makes the helper return 1 ends the call with
            ' the port already closed by the helper.
            Case "ZEISS"
                ' print "S14"+<CR><LF>
                'RES: "A"+<CR><LF>
                'TXD: "B"+<CR><LF>
                'RES1: "<h><v><d><CR><LF>"
                'RES2: "<h><v><d><CR><LF>" (Result additionally stored in ATP)
                'TXD: "Q"+<CR><LF>

                'TXD: "SMO/ U04;"<CR><LF>

                With mySP
                    .PortName = strComPort
                    .BaudRate = 1200
                    .Parity = Parity.Odd
                    .DataBits = 7
                    .StopBits = StopBits.Two
                    .Open()

                    tstr = "SMO/ U04;" & Chr(13) & Chr(10)
                    GetZeissAnswer(tstr, Op, TimeOut, bb)
                    If bb = 1 Then Exit Sub

                    tstr = "S14" & Chr(13) & Chr(10)
                    GetZeissAnswer(tstr, Op, TimeOut, bb)
                    If bb = 1 Then Exit Sub


                    lTimer = VB.Timer + 3
                    Do While VB.Timer < lTimer
                        'wait
                    Loop


                    tstr = "S14" & Chr(13) & Chr(10)
                    GetZeissAnswer(tstr, Op, TimeOut, bb)
                    If bb = 1 Then Exit Sub

                    tstr = "S11" & Chr(13) & Chr(10)
                    GetZeissAnswer(tstr, Op, TimeOut, bb)
                    If bb = 1 Then Exit Sub

                    tstr = "SMO/ M02;" & Chr(13) & Chr(10)
                    GetZeissAnswer(tstr, Op, TimeOut, bb)

                    tstr = "S14" & Chr(13) & Chr(10)
                    GetZeissAnswer(tstr, Op, TimeOut, bb)
                    If bb = 1 Then Exit Sub

                    'Close port
                    .Close()
                End With

        End Select

        Exit Sub

' Uses the same message table as SetZero's, and the default case appends Op, the last reply read.
DoError:
        Select Case bb
            Case 1
                ErrMsg = "No response.  Check instrument mode or connection"
            Case 2
                ErrMsg = "Error received from instrument"
            Case 3
                ErrMsg = "Unable to open com port"
            Case 4
                ErrMsg = "Mode set command ignored by instrument"
            Case 5
                ErrMsg = "Measure command ignored by instrument"
            Case 6
                ErrMsg = "Send data command ignored by instrument"
            Case 7
                ErrMsg = "Acknowledge command ignored by instrument"
            Case 8
                ErrMsg = "No data received from instrument"
            Case 9
                ErrMsg = "No instrument selected"
            Case 10
                ErrMsg = "Timed out waiting for data"
            Case 11
                ErrMsg = "Zero set command ignored by instrument"
            Case 12
                ErrMsg = "Unable to close com port"
            Case Else
                ErrMsg = Err.Description & vbCrLf & Op
        End Select

        If mySP.IsOpen Then mySP.Close()
    End Sub



    ''' <summary>
    ''' Sends Txd on the already open mySP after a 0.2 s pause, then waits up to TimeOut seconds for
    ''' more than 2 bytes, stripping CR LF and every "?" from the reply. "A" or "Q" gives ErrNum 0
    ''' and "E" gives 2. "R" or "W" repeats the send and wait with no retry limit. Any other reply
    ''' gives 1 and closes the port. If nothing arrives, Rxd keeps its value from entry, and that
    ''' value is what gets judged.
    ''' </summary>
    Private Sub GetZeissAnswer(ByRef Txd As String, ByRef Rxd As String, ByVal TimeOut As Integer, ByRef ErrNum As Short)

        Dim lTimer As Single


        Do
            ErrNum = 0

            'Wait 0.2 seconds to send data
            lTimer = VB.Timer + 0.2
            Do While VB.Timer < lTimer
            Loop

            mySP.Write(Txd)

            lTimer = VB.Timer + TimeOut
            Do While VB.Timer < lTimer
                If mySP.BytesToRead > 2 Then
                    Rxd = mySP.ReadExisting()
                    Rxd = Replace(Rxd, Chr(13) & Chr(10), "")
                    Rxd = Replace(Rxd, "?", "")
                    Exit Do
                End If
            Loop

            Select Case Rxd
                Case "A"
                    ErrNum = 0
                    Exit Do
                Case "Q"
                    ErrNum = 0
                    Exit Do
                Case "E"
                    ErrNum = 2
                    Exit Do
                Case "R"
                    'Send again
                Case "W"
                    'Instrument busy, send again
                Case Else
                    ErrNum = 1
                    mySP.Close()
                    Exit Do
            End Select
        Loop

    End Sub

    ''' <summary>
    ''' Turns an error reply into a two-line message. The parameter is ByRef, so the CR LF removal
    ''' changes the caller's string too.
    ''' </summary>
    Public Function WildError(ByRef WildErrorCode As String) As String
        Dim ErrDesc As String

        'From Wild TC1600 manual
        '0100 Instrument busy
        '0127 Invalid command: unrecognized command or input buffer overflow
        'E112 Battery low
        'E117 Initialization error
        'E119 Temperature out of range
        'E139 EDM error: facility not activated or no target acquired
        'E144 V or Hz collimation error
        'E150 Angle error
        'E158 Misalignment error
        'E182 Position error: traverse timeout
        'E190 General motorization error
        'E191 Data error: record mask error
        'E194 General error
        'E197 ATR error: no ATR or EGL on TCM not available

        WildErrorCode = Replace(WildErrorCode, Chr(13) & Chr(10), "")
        ' Matching is on the whole stripped string, so any extra characters, such as trailing
        ' spaces, fall to the default text, which quotes the stripped code.
        Select Case WildErrorCode
            Case "@W100"
                ErrDesc = "Instrument busy / not ready." & vbCrLf & "Possible interface problem."
            Case "@W127"
                ErrDesc = "Invalid command." & vbCrLf & "Unrecognized command or input buffer overflow."
            Case "@E112"
                ErrDesc = "Battery low." & vbCrLf & "Replace battery."
            Case "@E117"
                ErrDesc = "InitializatiOn Error." & vbCrLf & "Call Leica for service."
            Case "@E119"
                ErrDesc = "Temperature out of range." & vbCrLf & "Refer to manual for temperature range."
            Case "@E139"
                ErrDesc = "EDM error!" & vbCrLf & "Check EDM mode and target."
            Case "@E144"
                ErrDesc = "V or Hz collimatiOn Error!" & vbCrLf & "Check calibration data."
            Case "@E150"
                ErrDesc = "Angle error!" & vbCrLf & "Call Leica for service."
            Case "@E158"
                ErrDesc = "One of the instrument's sensor corrections could not be assigned." & vbCrLf & "Check instrument level or instrument compensator switch."
            Case "@E182"
                ErrDesc = "Telescope position out of range." & vbCrLf & "Positioning timeout;Instrument could not position; Try again."
            Case "@E190"
                ErrDesc = "General motorizatiOn Error." & vbCrLf & "If frequently occurring, call Leica for service."
            Case "@E191"
                ErrDesc = "Data error." & vbCrLf & "Check record mask."
            Case "@E194"
                ErrDesc = "General error." & vbCrLf & "If frequently occurring, call Leica for service."
            Case "@E197"
                ErrDesc = "ATR error." & vbCrLf & "ATR not enabled; check ATR function."
            Case Else
                ErrDesc = "Unknown error code received" & vbCrLf & "Error code " & WildErrorCode
        End Select

        WildError = ErrDesc
    End Function

    ''' <summary>
    ''' Opens ComPort at 9600 baud, even parity, 7 data bits and 1 stop bit. It sends every
    ''' non-empty entry of arrTXD in order and stores each reply in arrRXD at the same index, so
    ''' arrRXD must cover arrTXD's bounds. A reply starting with "?" clears ErrMsg, and one starting
    ''' with "@" sets it from WildError and stops the loop. Other replies leave ErrMsg unchanged.
    ''' </summary>
    Public Sub WildTS(ByRef ComPort As String, ByRef Connect As String, ByRef TimeOut As Short, ByRef arrTXD() As String, ByRef arrRXD() As String, ByRef ErrMsg As String)

        Dim CmdNum As Short
        Dim Lt As Single

        ' No error handler is set, so a failure to open, write or read goes to the caller and
        ' skips the Close below.
        With mySP
            .PortName = ComPort
            .BaudRate = 9600
            .Parity = Parity.Even
            .DataBits = 7
            .StopBits = StopBits.One
            .Open()
        End With

        ' The loop runs from LBound to UBound, so any lower bound works. Empty entries are skipped
        ' with no pause and leave their arrRXD slot as it was.
        For CmdNum = LBound(arrTXD) To UBound(arrTXD)
            If arrTXD(CmdNum) <> "" Then
                Lt = VB.Timer + 0.2

                Do While VB.Timer < Lt
                Loop        'wait 200 milliseconds before writing

                'Write the character
                mySP.Write(arrTXD(CmdNum))
                ' Commands are compared including their CR LF. The two listed commands get 1.5 s
                ' before the reply is read, and every other command gets 0.5 s.
                If arrTXD(CmdNum) = "GET/M/WI21/WI22" & Chr(13) & Chr(10) Then
                    Lt = VB.Timer + 1.5

                ElseIf arrTXD(CmdNum) = "SET/161/3" & Chr(13) & Chr(10) Then
                    Lt = VB.Timer + 1.5

                Else

                    Lt = VB.Timer + 0.5        'wait a half sec
                End If
                Do While VB.Timer < Lt       'delay longer before reading response
                Loop

                'Store the response

                arrRXD(CmdNum) = mySP.ReadExisting() 'Read the response

                Application.DoEvents()

                ' arrRXD(CmdNum) is passed ByRef to WildError, so the stored reply also loses its
                ' CR LF.
                If Left(arrRXD(CmdNum), 1) = "?" Then
                    ErrMsg = ""
                ElseIf Left(arrRXD(CmdNum), 1) = "@" Then
                    ErrMsg = WildError(arrRXD(CmdNum))
                    Exit For
                End If
            End If
        Next CmdNum

        ' Reached after the loop finishes or after Exit For.
        mySP.Close()

    End Sub


    ''' <summary>
    ''' Acts only when strInstMake matches its single Case, compared without Trim; any other value
    ''' does nothing. For each index 0 to 7 with a non-empty arrSpec entry, it builds "spec/ param;"
    ''' plus CR LF and follows it with the same S14, wait, S14, S11, mode-reset, S14 handshake used
    ''' by SwitchDistUnits. Both arrays need at least eight elements, and ErrMsg is never assigned.
    ''' </summary>
    Public Sub SetInstParam(ByRef arrSpec() As String, ByRef arrParam() As String, ByRef TimeOut As Short, ByRef ErrMsg As String)
        'adapted from wildts sub
        'this seems backwards but simulate the moves for backplate slope
        'measurement leica
        'note: do not put any other comport writes in this routine,
        Dim CmdNum As Short
        Dim Lt As Single

        Dim ErrNum As Short
        Dim resp As String  'response
        Dim cmd As String   'command

        resp = ""
        Select Case strInstMake
            Case "ZEISS"

                With mySP
                    .PortName = strComPort
                    .BaudRate = 1200
                    .Parity = Parity.Odd
                    .DataBits = 7
                    .StopBits = StopBits.Two
                    .Open()
                End With

                For CmdNum = 0 To 7
                    If arrSpec(CmdNum) <> "" Then


                        ' These rewrites change the caller's arrays. Spec "41" with param "0"
                        ' becomes "SMO/ U04;" plus CR LF, the same command SwitchDistUnits starts
                        ' with. The param rewrite applies whatever the spec is.
                        If arrSpec(CmdNum) = "41" Then arrSpec(CmdNum) = "SMO"
                        If arrParam(CmdNum) = "0" Then arrParam(CmdNum) = "U04"
                        cmd = arrSpec(CmdNum) & "/ " & arrParam(CmdNum) & ";" & vbCrLf
                        ' ErrNum 1 means GetZeissAnswer has already closed the port, so returning
                        ' leaves it closed. ErrNum 2 goes on with the next step.
                        GetZeissAnswer(cmd, resp, TimeOut, ErrNum)
                        If ErrNum = 1 Then Exit Sub

                        cmd = "S14" & vbCrLf
                        GetZeissAnswer(cmd, resp, TimeOut, ErrNum)
                        If ErrNum = 1 Then Exit Sub

                        Lt = VB.Timer + 3
                        Do While VB.Timer < Lt
                            'wait 3 sec
                        Loop

                        cmd = "S14" & vbCrLf
                        GetZeissAnswer(cmd, resp, TimeOut, ErrNum)
                        If ErrNum = 1 Then Exit Sub

                        cmd = "S11" & vbCrLf
                        GetZeissAnswer(cmd, resp, TimeOut, ErrNum)
                        If ErrNum = 1 Then Exit Sub

                        ' The answer to this mode reset is not tested before the final S14.
                        cmd = "SMO/ M02;" & vbCrLf
                        GetZeissAnswer(cmd, resp, TimeOut, ErrNum)

                        cmd = "S14" & vbCrLf
                        GetZeissAnswer(cmd, resp, TimeOut, ErrNum)
                        If ErrNum = 1 Then Exit Sub

                    End If

                Next CmdNum


                'Close port
                mySP.Close()


        End Select

    End Sub

    ''' <summary>
    ''' Sends something only for the make pair and model named in its nested Selects. It fills
    ''' element 0 of a two-element command array and hands it to WildTS on strComPort. The replies
    ''' land in RX, which is dropped on return, and ErrMsg is whatever WildTS leaves. Other makes or
    ''' models return without touching the port.
    ''' </summary>
    Public Sub CheckBattery(ByRef TimeOut As Short, ByRef ErrMsg As String)
        Dim TX(1) As String
        Dim RX(1) As String
        Dim CMD As String = ""

        Select Case Trim(strInstMake)
            Case "WILD", "LEICA"

                Select Case Trim(strInstModel)
                    Case "TDM5005"

                        TX(0) = ""
                        WildTS(strComPort, CMD, TimeOut, TX, RX, ErrMsg)

                End Select
        End Select

    End Sub

End Module
