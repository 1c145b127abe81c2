' Validates two fixed-width sub-records of a description file, an underground mark record and a
' reset record, and writes error and warning lines to the output file numbered F2. Each routine
' slices fields by column with Mid and Trim. It then checks that blank and non-blank fields agree
' and that codes come from allowed sets. Each reported problem is followed by a PrntSSNErr or
' PrntSSNWarn call on the same file. A wrong record length is reported but does not stop the
' remaining checks, and ChkReset also reports through blnRFd whether both reset fields were
' filled.
Option Strict Off
Option Explicit On


Partial Module modChkDFile
    ''' <summary>
    ''' Checks a 17-character underground record. Column 2 holds the category, 3–4 the monumentation
    ''' code, 5–6 the setting code, 7–14 the setting date, 15 the magnetic code and 16 the stability
    ''' code. Checking goes on after a bad length, so one pass reports every problem it can find.
    ''' </summary>
    Public Sub ChkUdgMark(ByRef DRec As String, ByRef F2 As Short)
        ' extract fields from ADD record
        Dim udgDate, magCode, stbCode As String
        If Len(DRec) <> 17 Then
            Print(F2, "--(ERROR) Invalid underground mark record length [")
            PrintLine(F2, Len(DRec).ToString("####") & "], 17 characters expected.")
            PrntSSNErr(F2)
        End If
        Dim udgCat As String = Trim(Mid(DRec, 2, 1))
        Dim ugmCode As String = Trim(Mid(DRec, 3, 2))
        Dim udgSetting As String = Trim(Mid(DRec, 5, 2))
        udgDate = Trim(Mid(DRec, 7, 8))
        magCode = Trim(Mid(DRec, 15, 1))
        stbCode = Trim(Mid(DRec, 16, 1))

        ' Scode is not declared here, so it must already hold the surface marker's setting code.
        ' Any value outside this list ends the check with a single error, and no field-level
        ' errors are reported until the surface code is accepted.
        Select Case Scode
            Case "00", "04", "07", "09", "80" '  ok
            Case Else
                PrintLine(F2, "--(ERROR) An underground record can exist only when the setting code of the surface marker/monument")
                PrintLine(F2, TAB(11), "is in the range [00,04,07,09,80].  The surface marker/monument's setting code is [" & Scode & "].")
                PrintLine(F2, TAB(11), "Remove the entire underground record for this description.")
                PrntSSNErr(F2)
                Exit Sub
        End Select


        ' check for valid Underground marker category
        If udgCat <> "" And udgCat <> "U" Then
            PrintLine(F2, "--(ERROR) Underground monumentation category code [" & udgCat & "] is invalid.")
            PrntSSNErr(F2)
        End If

        ' check underground marker/monument type code, if marker code is blank
        ' then the rest of the fields should be blank, else the rest of the fields
        ' must have data present
        Select Case ugmCode
            ' A blank code means the record should carry no underground data, so each remaining
            ' field is checked and reported on its own.
            Case "" ' marker/monument code is blank, thus,
                ' all other underground fields should be blank too.
                If udgSetting <> "" Then
                    PrintLine(F2, "--(ERROR) Underground setting (class) code [" & udgSetting & "]")
                    PrintLine(F2, TAB(11), "must be blank when underground monumentation code is blank.")
                    PrntSSNErr(F2)
                End If
                If udgDate <> "" Then
                    PrintLine(F2, "--(ERROR) Underground setting date [" & udgDate & "]")
                    PrintLine(F2, TAB(11), "must be blank when underground monumentation code is blank.")
                    PrntSSNErr(F2)
                End If
                If magCode <> "" Then
                    PrintLine(F2, "--(ERROR) Underground magnetic code [" & magCode & "]")
                    PrintLine(F2, TAB(11), "must be blank when underground monumentation code is blank.")
                    PrntSSNErr(F2)
                End If
                If stbCode <> "" Then
                    PrintLine(F2, "--(ERROR) Underground vertical stability code [" & stbCode & "]")
                    PrintLine(F2, TAB(11), "must be blank when underground monumentation code is blank.")
                    PrntSSNErr(F2)
                End If
            ' "G" To "Z" is a string range, so two-letter codes starting with G through Y, such as
            ' "GA" or "XY", pass as well as single letters. "F", a lone "D", "DA" and "ZA" fall
            ' through to Case Else.
            Case "A", "B", "C", "DD", "DE", "DH", "DO", "DR", "DS", "DZ", "E", "G" To "Z"
                ' marker/monument code is non-blank, thus, check for valid setting code
                Select Case udgSetting
                    ' The setting code is matched against this one list for every non-blank
                    ' monumentation code. The message wording covers both an unknown code and a
                    ' bad pairing.
                    Case "00", "02", "04", "15", "16", "65", "66", "80"
                    Case Else
                        PrintLine(F2, "--(ERROR) Setting (class) code [" & udgSetting & "] is invalid or")
                        PrintLine(F2, TAB(11), "setting code [" & udgSetting & "] and monumentation code [" & ugmCode & "]")
                        PrintLine(F2, TAB(11), "are not valid in combination.")
                        PrntSSNErr(F2)
                End Select
                ' A missing date is only a warning, while blank magnetic and stability codes are
                ' errors.
                If udgDate = "" Then
                    PrintLine(F2, "--(WARNING) Underground setting date should not be blank when")
                    PrintLine(F2, TAB(11), "underground monumentation code [" & ugmCode & "] is non-blank.")
                    PrntSSNWarn((F2))
                Else
                    If isValidDate(udgDate) = False Then
                        PrintLine(F2, "--(ERROR) Underground setting date [" & udgDate & "] is invalid.")
                        PrntSSNErr(F2)
                    End If
                End If
                If magCode = "" Then
                    PrintLine(F2, "--(ERROR) Underground magnetic property code cannot be blank when")
                    PrintLine(F2, TAB(11), "underground monumentation code [" & ugmCode & "] is non-blank.")
                    PrntSSNErr(F2)
                Else ' check for valid magnetic code
                    Select Case magCode
                        ' "M" To "P" on a one-character value takes the letters M, N, O and P.
                        Case "A", "B", "H", "I", "M" To "P", "R", "S", "T"
                        Case Else
                            PrintLine(F2, "--(ERROR) Underground magnetic property code [" & magCode & "] is invalid.")
                            PrntSSNErr(F2)
                    End Select
                End If
                ' check for valid vertical stability code
                If stbCode = "" Then
                    PrintLine(F2, "--(ERROR) Underground vertical stability code cannot be blank when")
                    PrintLine(F2, TAB(11), "underground monumentation code [" & ugmCode & "] is non-blank.")
                    PrntSSNErr(F2)
                Else
                    Select Case stbCode
                        ' Only A, B, C or D are accepted.
                        Case "A" To "D"
                        Case Else
                            PrintLine(F2, "--(ERROR) Underground vertical stability code [" & stbCode & "] is invalid.")
                            PrntSSNErr(F2)
                    End Select
                End If
            Case Else
                PrintLine(F2, "--(ERROR) Underground monumentation code [" & ugmCode & "] is invalid.")
                PrntSSNErr(F2)
        End Select
    End Sub
    ''' <summary>
    ''' Checks a 58-character reset record, where columns 2–7 hold the new PID and 8–57 the new
    ''' designation. blnRFd is assigned on every call, whether or not errors were found.
    ''' </summary>
    Private Sub ChkReset(ByRef DRec As String, ByRef F2 As Short, ByRef blnRFd As Boolean)
        ' extract fields from Reset record
        Dim sVar, newPID As String
        Dim newStaDes As String
        Dim RBND As String = ""
        If Len(DRec) <> 58 Then
            Print(F2, "--(ERROR) Invalid reset record length [")
            PrintLine(F2, Len(DRec).ToString("####") & "], 58 characters expected.")
            PrntSSNErr(F2)
        End If
        newPID = Trim(Mid(DRec, 2, 6))
        newStaDes = Trim(Mid(DRec, 8, 50))
        ' RBND is used only as an argument to FindBadCharDesigAlias below.
        RBND = Trim(Mid(DRec, 113, 50))
        If newPID = "" Then
            If newStaDes <> "" Then
                PrintLine(F2, "--(ERROR) Station remonumentation designation [" & newStaDes & "] must be blank")
                PrintLine(F2, TAB(11), "when remonumentation PID is blank.")
                PrntSSNErr(F2)
            End If
        Else
            ' newPID was trimmed, so a length under 6 means the six-column field had blanks at
            ' either end.
            If Len(newPID) <> 6 Then
                PrintLine(F2, "--(ERROR) Remonumentation PID must be 6 characters in length.")
                PrntSSNErr(F2)
            Else
                ' These checks read the raw columns rather than the trimmed value. They run only
                ' once the trimmed PID is six characters long, so both cover the same characters.
                sVar = Mid(DRec, 2, 2)
                If IsAlpha(sVar) = False Then
                    PrintLine(F2, "--(ERROR) The first two characters of remonumentation PID [" & Mid(DRec, 2, 2) & "]")
                    PrintLine(F2, TAB(11), "must be in uppercase and alphabetic.")
                    PrntSSNErr(F2)
                Else
                    sVar = Mid(DRec, 4, 4)
                    If IsAlphaNum(sVar) = False Then
                        PrintLine(F2, "--(ERROR) The last four characters of remonumentation PID [" & Mid(DRec, 4, 4) & "]")
                        PrintLine(F2, TAB(11), "must be in uppercase and alphanumeric.")
                        PrntSSNErr(F2)
                    End If
                End If
            End If
            ' A non-blank PID requires a designation, and only a present designation is passed on
            ' for the character scan.
            If newStaDes = "" Then
                PrintLine(F2, "--(ERROR) Station remonumentation designation cannot be blank")
                PrintLine(F2, TAB(11), "when the remonumentation PID [" & newPID & "] is non blank")
                PrntSSNErr(F2)
            Else
                FindBadCharDesigAlias("remonumentation designation", newStaDes, newPID, F2, "", RBND, "", "N")
            End If
        End If
        ' The flag is true whenever both fields are non-blank, even if the PID failed the checks
        ' above. For example, a four-character PID with a designation still sets it to true.
        If newStaDes = "" Or newPID = "" Then
            blnRFd = False
        Else
            blnRFd = True
        End If
    End Sub
End Module
