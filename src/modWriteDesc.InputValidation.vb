Imports System.IO

Partial Module modWriteDesc

    ''' <summary>
    ''' Accepts a photo name made only of uppercase letters, digits and - _ . =, split on "-" into
    ''' at least three parts. The last part is a yyyymmdd date and the part before it is a view
    ''' code. A trailing ".jpg" in any case is ignored. Example without a PID: "ROLL1-3NE-20150612".
    ''' </summary>
    Public Function IsValidPhotoName(ByVal strPhotoName As String) As Boolean
        Dim strTemp As String
        Dim iPos As Short
        Dim arstrTemp() As String

        strTemp = ""

        IsValidPhotoName = False

        If strPhotoName = "" Then
            Exit Function
        End If

        If Right(LCase(strPhotoName), 4) = ".jpg" Then
            strPhotoName = Path.GetFileNameWithoutExtension(strPhotoName)
        End If

        ' Any character that sorts outside "A" to "Z" must be a digit or one of the four listed
        ' symbols, or the name is rejected.
        For iPos = 1 To Len(strPhotoName)
            strTemp = Mid(strPhotoName, iPos, 1)
            Select Case strTemp
                Case "-", "_", ".", "="
                Case Is < "A", Is > "Z"
                    If Not (strTemp >= "0" AndAlso strTemp <= "9") Then
                        IsValidPhotoName = False
                        Exit Function
                    End If

            End Select
        Next iPos

        If InStr(strPhotoName, "-") = 0 Then
            IsValidPhotoName = False
            Exit Function
        End If

        arstrTemp = Split(strPhotoName, "-")

        ' Fewer than three parts cannot hold a leading part, a view code and a date.
        If UBound(arstrTemp) < 2 Then
            IsValidPhotoName = False
            Exit Function
        End If

        If Len(arstrTemp(1)) > 50 Then
            IsValidPhotoName = False
            Exit Function
        End If

        ' When isValidPID accepts the first part, at least four parts are needed. Otherwise there
        ' must be exactly three, so part 1 is also the view code.
        If isValidPID(arstrTemp(0)) Then
            If UBound(arstrTemp) < 3 Then
                IsValidPhotoName = False
                Exit Function
            End If
        ElseIf UBound(arstrTemp) > 2 Then
            IsValidPhotoName = False
            Exit Function
        End If

        If arstrTemp(1) = "" Then
            IsValidPhotoName = False
            Exit Function
        End If

        ' The view code is "1", "2", "4" or "V" alone, or "3" followed by one of the 16 compass
        ' points, such as "3NNE". A bare "3" fails because the text after it is empty.
        Select Case Left(arstrTemp(UBound(arstrTemp) - 1), 1)
            Case "1", "2", "4", "V"
                If Len(arstrTemp(UBound(arstrTemp) - 1)) > 1 Then
                    IsValidPhotoName = False
                    Exit Function
                End If
            Case "3"
                If Len(arstrTemp(UBound(arstrTemp) - 1)) > 4 Then
                    IsValidPhotoName = False
                    Exit Function
                End If
                Select Case Mid(arstrTemp(UBound(arstrTemp) - 1), 2)
                    Case "N", "NNE", "NE", "ENE", "E", "ESE", "SE", "SSE", "S", "SSW", "SW", "WSW", "W", "WNW", "NW", "NNW"
                    Case Else
                        IsValidPhotoName = False
                        Exit Function
                End Select
            Case Else
                IsValidPhotoName = False
                Exit Function
        End Select

        ' The date part must be exactly 8 characters, so the year-only and year-month forms that
        ' isValidDate allows are refused here.
        If Not isValidDate(arstrTemp(UBound(arstrTemp))) Or Not Len(arstrTemp(UBound(arstrTemp))) = 8 Then
            IsValidPhotoName = False
            Exit Function
        ElseIf Val(Left(arstrTemp(UBound(arstrTemp)), 4)) < 1990 Then
            IsValidPhotoName = False
            Exit Function
        ElseIf Val(Mid(arstrTemp(UBound(arstrTemp)), 5, 2)) < 1 Or Val(Mid(arstrTemp(UBound(arstrTemp)), 5, 2)) > 12 Then
            IsValidPhotoName = False
            Exit Function
        ElseIf Val(Mid(arstrTemp(UBound(arstrTemp)), 7, 2)) < 1 Or Val(Mid(arstrTemp(UBound(arstrTemp)), 7, 2)) > 31 Then
            IsValidPhotoName = False
            Exit Function
        End If


        IsValidPhotoName = True

    End Function

    ''' <summary>
    ''' Accepts yyyy (1800 to the current year), yyyymm (month 1 to 12), or anything else read as
    ''' yyyymmdd. A 4- or 6-character value that fails its range check falls through with an empty
    ''' test string, so IsDate rejects it.
    ''' </summary>
    Public Function isValidDate(ByRef strDate As String) As Boolean
        Dim strTestDate As String
        Dim datTestDate, datFirstDayKeptRecords, datToday As Date
        strTestDate = ""
        isValidDate = False
        datToday = Now

        If Len(strDate) = 4 Then

            'If the length is 4 check to see if it's a valid year
            If Val(strDate) >= 1800 And Val(strDate) <= Val(datToday.ToString("yyyy")) Then
                isValidDate = True
                Exit Function
            End If
        ElseIf Len(strDate) = 6 Then
            'If the length is 6 check to see if it's a valid year/month
            If Val(Left(strDate, 4)) >= 1800 And Val(Left(strDate, 4)) <= Val(datToday.ToString("yyyy")) Then
                If Val(Mid(strDate, 5, 2)) > 0 And Val(Mid(strDate, 5, 2)) < 13 Then
                    isValidDate = True
                    Exit Function
                End If
            End If
        Else
            ' Rebuilt as YYYY-MM-DD for IsDate and CDate, a form read the same way in every culture.
            strTestDate = Left(strDate, 4) & "-" & Mid(strDate, 5, 2) & "-" & Mid(strDate, 7, 2)
        End If

        'Set the first date we keep records on. 
        'This needs to be the first day of the month/year we will be entering.
        datFirstDayKeptRecords = CDate("01/01/1800")
        If IsDate(strTestDate) Then
            datTestDate = CDate(strTestDate)
            If datTestDate > datFirstDayKeptRecords Or datTestDate = datToday Then
                isValidDate = True
            Else
                Exit Function
            End If
        Else
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Reads the first 8 characters as MMDDYYYY. On success it rewrites the caller's string as
    ''' yyyyMMdd, for example "06122015" becomes "20150612". It fails without changing the string
    ''' when the date is not after 1 Jan 1800 or is later than now.
    ''' </summary>
    Public Function IsValidDateMMDDYYYY(ByRef strdate As String) As Boolean
        Dim strTestDate As String
        Dim datTestDate, datFirstDayKeptRecords, datToday As Date

        strTestDate = ""

        datFirstDayKeptRecords = CDate("01/01/1800")
        datToday = Now

        IsValidDateMMDDYYYY = False

        ' Requiring 8 numeric characters first keeps the fixed-position slicing below meaningful.
        If IsNumeric(Left(strdate, 8)) Then
            strTestDate = "#" & Left(strdate, 2) & "/" & Mid(strdate, 3, 2) & "/" & Mid(strdate, 5, 4) & "#"
            If IsDate(strTestDate) Then
                datTestDate = CDate(strTestDate)
                If datTestDate > datFirstDayKeptRecords And datTestDate <= datToday Then
                    strdate = datTestDate.ToString("yyyyMMdd")
                    IsValidDateMMDDYYYY = True
                Else
                    IsValidDateMMDDYYYY = False
                End If
            Else
                IsValidDateMMDDYYYY = False
            End If
        Else
            IsValidDateMMDDYYYY = False
        End If

    End Function

    ''' <summary>
    ''' Filters a key press by field type (Flag) and changes e.KeyChar in place. Null and backspace
    ''' pass in every mode except 14. Enter moves focus as a Tab would and is swallowed. Any other
    ''' key not listed beeps and is swallowed.
    ''' </summary>
    Public Sub CheckKeyPress(ByRef e As System.Windows.Forms.KeyPressEventArgs, ByVal Flag As Short)

        'Flag is used to check which fields are being entered and what valid keys
        'are allowed

        Dim nKeyAscii As Integer
        nKeyAscii = Asc(e.KeyChar)

        Select Case Flag
            Case 0
                Select Case nKeyAscii
                    ' Flag 0 allows only space and the digits 0 to 2.
                    Case 0, 8
                    Case 32
                    Case 13
                        SendKeys.Send("{tab}")
                        nKeyAscii = 0
                    Case 48 To 50
                    Case Else
                        Beep()
                        nKeyAscii = 0
                End Select

            Case 1
                'If entering Condition or any integer field
                'only digits 0-9 are allowed

                Select Case nKeyAscii
                    Case 0, 8
                    Case 32
                    Case 13
                        SendKeys.Send("{tab}")
                        nKeyAscii = 0
                    Case 48 To 57
                    Case Else
                        Beep()
                        nKeyAscii = 0
                End Select

            Case 2
                'If entering Percentages:
                'only numeric characters including +-.

                Select Case nKeyAscii
                    Case 0, 8
                    Case 32
                    Case 13
                        SendKeys.Send("{tab}")
                        nKeyAscii = 0
                    Case 43, 45, 46
                    Case 48 To 57
                    Case Else
                        Beep()
                        nKeyAscii = 0
                End Select

            Case 3
                'If entering Location:  Convert all lowercase characters to uppercase
                'all characters (numbers and letters) including -
                'convert any lowercase to upper case

                Select Case nKeyAscii
                    Case 0, 8
                    Case 32
                    Case 13
                        SendKeys.Send("{tab}")
                        nKeyAscii = 0
                    ' Besides the hyphen, "!" and "+" are also let through here.
                    Case 33
                    Case 43, 45
                    Case 48 To 57
                    Case 65 To 90
                    Case 97 To 122
                        ' Lowercase ASCII letters are 32 above their uppercase form, for example
                        ' "a" (97) becomes "A" (65).
                        nKeyAscii = nKeyAscii - 32
                    Case Else
                        Beep()
                        nKeyAscii = 0
                End Select

            Case 4
                'Converting lowercase letters to uppercase
                'notably for ONMA-RankComment
                Select Case nKeyAscii
                    ' No space is allowed in this mode; only the hyphen and letters pass.
                    Case 0, 8
                    Case 13
                        SendKeys.Send("{tab}")
                        nKeyAscii = 0
                    Case 45
                    Case 65 To 90
                    Case 97 To 122
                        nKeyAscii = nKeyAscii - 32
                    Case Else
                        Beep()
                        nKeyAscii = 0
                End Select

            Case 5
                'Insert any lowercase letters as upper case letters (for either z or l or interval notation)
                'only digits, . and N or E or S or W are allowed
                Select Case nKeyAscii
                    Case 0, 8
                    Case 13
                        SendKeys.Send("{tab}")
                        nKeyAscii = 0
                    Case 46, 48 To 57
                    Case 69, 78, 83, 87
                    Case 101, 110, 115, 119 'lc converted to uc
                        nKeyAscii = nKeyAscii - 32
                    Case Else
                        Beep()
                        nKeyAscii = 0
                End Select

            Case 6 'lc to uc for Y or N
                Select Case nKeyAscii
                    Case 0, 8, 32
                    Case 13
                        SendKeys.Send("{tab}")
                        nKeyAscii = 0
                    Case 78, 89
                    Case 110, 121
                        nKeyAscii = nKeyAscii - 32
                    Case Else
                        Beep()
                        nKeyAscii = 0
                End Select

            Case 7 'lc direction to uc for direction: N, S, E, W
                Select Case nKeyAscii
                    Case 0, 8
                    Case 13
                        SendKeys.Send("{tab}")
                        nKeyAscii = 0
                    Case 69, 78, 83, 87
                    Case 101, 110, 115, 119 'lc direction to uc
                        nKeyAscii = nKeyAscii - 32
                    Case Else
                        Beep()
                        nKeyAscii = 0
                End Select

            Case 8

                Select Case nKeyAscii
                    Case 0, 8
                    Case 32
                    Case 13
                        SendKeys.Send("{tab}")
                        nKeyAscii = 0
                    ' Allows & ( ) , - . / : ; along with space, digits and letters.
                    Case 38, 40 To 41, 44 To 47, 58, 59
                    Case 48 To 57, 65 To 90
                    Case 97 To 122 'convert lowercase to uppercase
                        nKeyAscii = nKeyAscii - 32
                    Case Else
                        Beep()
                        nKeyAscii = 0
                End Select

            Case 9
                Select Case nKeyAscii
                    Case 0, 8
                    Case 32
                    Case 13
                        SendKeys.Send("{tab}")
                        nKeyAscii = 0
                    Case 46, 48 To 57
                    Case Else
                        Beep()
                        nKeyAscii = 0
                End Select
            Case 10
                'converting lowercase letters to uppercase for NADM-HistoricFlag
                Select Case nKeyAscii
                    Case 0, 8
                    Case 32
                    Case 13
                        SendKeys.Send("{tab}")
                        nKeyAscii = 0
                    Case 43, 45, 46, 48 To 57
                    Case 65 To 90
                    Case 97 To 122 'lc to uc
                        nKeyAscii = nKeyAscii - 32
                    Case Else
                        Beep()
                        nKeyAscii = 0
                End Select
            Case 11
                'Converting lowercase letters to uppercase; acceptable values: F or M

                Select Case nKeyAscii
                    Case 0, 8
                    Case 32
                    Case 13
                        SendKeys.Send("{tab}")
                        nKeyAscii = 0
                    Case 70, 77
                    Case 102, 109 'lc to uc
                        nKeyAscii = nKeyAscii - 32
                    Case Else
                        Beep()
                        nKeyAscii = 0
                End Select

            Case 12
                'Converting lowercase letters to uppercase; acceptable values: F or C

                Select Case nKeyAscii
                    Case 0, 8
                    Case 32
                    Case 13
                        SendKeys.Send("{tab}")
                        nKeyAscii = 0
                    Case 67, 70
                    Case 99, 102 'lc to uc
                        nKeyAscii = nKeyAscii - 32
                    Case Else
                        Beep()
                        nKeyAscii = 0
                End Select
            Case 13
                'Converting lowercase letters to uppercase; acceptable value: R

                Select Case nKeyAscii
                    Case 0, 8
                    Case 32
                    Case 13
                        SendKeys.Send("{tab}")
                        nKeyAscii = 0
                    Case 82
                    Case 114 'lc to uc
                        nKeyAscii = nKeyAscii - 32
                    Case Else
                        Beep()
                        nKeyAscii = 0
                End Select

            ' Every key is refused here, including backspace and Enter, so the field cannot be
            ' edited from the keyboard.
            Case 14
                Beep()
                nKeyAscii = 0

            Case Else
                ' The default set allows space, the punctuation from " to /, digits, the
                ' characters : < = > ?, and letters. It refuses ! ; @ [ and the characters above
                ' Z.
                Select Case nKeyAscii
                    Case 0, 8
                    Case 32
                    Case 13
                        SendKeys.Send("{tab}")
                        nKeyAscii = 0
                    Case 34 To 47
                    Case 48 To 57
                    Case 58
                    Case 60 To 63
                    Case 65 To 90
                    Case 97 To 122
                        nKeyAscii = nKeyAscii - 32
                    Case Else
                        Beep()
                        nKeyAscii = 0
                End Select
        End Select

        ' A code of 0 becomes a NUL character. Setting Handled stops it from reaching the text
        ' box.
        e.KeyChar = Chr(nKeyAscii)
        If nKeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' True when more than 90% of the space-separated words of HistText appear as substrings
    ''' anywhere in NewText.
    ''' </summary>
    Public Function CompareHistNew(ByRef HistText As String, ByRef NewText As String) As Boolean
        'Use this function to look for comments and photo captions which may have been entered with
        'a temporary ID number in the past, but have since been corrected to PID.
        'E.G. SFM-ABC-123-4V-31-A1007079 could have been entered before the PID was known.  
        'pid XXXX was one of the two images in the stereo pair and the photo caption also had that
        'image's pid in parentheses.
        'Later, the description was written into the database.  Then, the user determined that pid was
        'taken after the described site visit and was not in the roll.  The user corrected the comment
        'and photo caption to show SFM instead of XXXX.

        Dim strVal() As String
        Dim idx, matches As Short

        ' A text with no space is never treated as a match. This also guarantees UBound is at
        ' least 1, so the division below cannot be by zero.
        If InStr(1, HistText, " ") = 0 Then Return False

        strVal = Split(HistText, " ")

        For idx = LBound(strVal) To UBound(strVal)

            ' Blank entries come from consecutive spaces. They are never counted as matches but
            ' still count toward UBound.
            If Trim(strVal(idx)) = "" Then
                GoTo NextOne
            End If

            If InStr(1, NewText, strVal(idx)) = 0 Then
                GoTo NextOne
            Else
                matches += 1
            End If

NextOne:
        Next

        'how many words are the same, vs different
        If matches / (UBound(strVal) + 1) > 0.9 Then
            Return True
        Else
            Return False
        End If

    End Function

End Module
