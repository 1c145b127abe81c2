' Validates the fields of a record and writes error lines to the open output file numbered F2,
' calling PrntSSNErr after each reported error. Two lookup tables are read from SupportFilePath on
' first use and kept in Static variables for later calls. ChkLocale walks the country, state and
' county rows of Country.dat, and IsValidMonCode searches the text of Monument_category.dat.
' FindBadCharSpecApp checks special application codes against the monumentation code.
' FindBadCharText prints nothing and passes its findings back through ByRef arguments.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modChkDFile

    ''' <summary>
    ''' Scans the first five characters of strInput; Mid returns "" past the end, so a shorter
    ''' string acts as if padded with blanks. F, O, T and W may each appear once, and each repeat
    ''' after the first prints a duplicate error, so "FFF" gives two. The flags are local, so
    ''' repeats are counted only within one call.
    ''' </summary>
    Private Sub FindBadCharSpecApp(ByRef strInput As String, ByRef MCode As String, ByRef F2 As Short)

        Dim blnA As Boolean
        Dim blnB As Boolean
        Dim blnE As Boolean
        Dim blnK As Boolean
        Dim i As Short
        Dim strChar As String

        Select Case MCode

            ' This is a string range, so multi-character codes such as "DQ" can fall inside it as
            ' well as single letters; only codes matching this Case get the character scan.
            Case "A" To "Z", "DA", "DB", "DD", "DE", "DG", "DH", "DJ", "DK", "DM", "Do", "DP", "DQ", "DR", "DS", "DT", "DU", "DV", "DW", "DZ"
                'as of desc version 5.1

                'check for misc codes
                For i = 1 To 5
                    strChar = VB.Mid(strInput, i, 1)
                    Select Case strChar
                        Case "F"
                            If blnA Then
                                PrintLine(F2, "--(Error) Duplicate code found In special application codes [" & strChar & "].")
                                PrntSSNErr(F2)
                            End If
                            blnA = True
                        Case "O"
                            If blnB Then
                                PrintLine(F2, "--(Error) Duplicate code found In special application codes [" & strChar & "].")
                                PrntSSNErr(F2)
                            End If
                            blnB = True
                        Case "T"
                            If blnE Then
                                PrintLine(F2, "--(Error) Duplicate code found In special application codes [" & strChar & "].")
                                PrntSSNErr(F2)
                            End If
                            blnE = True
                        Case "W"
                            If blnK Then
                                PrintLine(F2, "--(Error) Duplicate code found In special application codes [" & strChar & "].")
                                PrntSSNErr(F2)
                            End If
                            blnK = True
                        ' Blanks, and the empty result of reading past the end, are accepted
                        ' without setting any flag.
                        Case " ", ""
                        Case Else
                            ' Any other character is reported along with the current condition
                            ' code CCode; for example "FX" accepts F and then reports X.
                            PrintLine(F2, "--(Error) [" & strChar & "] In special application codes Is invalid For")
                            PrintLine(F2, TAB(11), "condition code [" & CCode & "] And monumentation code [" & MCode & "].")
                            PrntSSNErr(F2)
                    End Select
                Next i

            Case Else
                ' Every code outside the first Case reaches this message, and it is written
                ' whatever strInput holds.
                PrintLine(F2, "--(Error) Special application codes [" & strInput & "] must be blank")
                PrintLine(F2, TAB(11), "For condition code [" & CCode & "] And monumentation code [" & MCode & "].")
                PrntSSNErr(F2)

        End Select

    End Sub

    ''' <summary>
    ''' Reads Country.dat rows in file order as a nested hierarchy. An RA row whose columns 5-6
    ''' equal Country opens the country, and an RB row whose columns 5-6 equal State opens the state
    ''' inside it. The RC rows after that are counties, with a three-character FIPS in columns 5-7
    ''' and the name from column 9.
    ''' </summary>
    Public Sub ChkLocale(ByVal Country As String, ByVal State As String, ByVal FIPS As String, ByVal County As String, ByVal F2 As Short, ByVal SSN As Integer)

        Static strCountry() As String
        Static blnReadCountryFile As Boolean
        Dim blnC As Boolean
        Dim blnS As Boolean
        Dim blnCounty As Boolean
        Dim blnF As Boolean
        Dim i As Short
        Dim strError As String = ""
        Dim T As String = ""
        Dim DFile As String

        ' The flag is set whatever FTA reports in strError, so the file is read at most once per
        ' run.
        If blnReadCountryFile = False Then
            DFile = SupportFilePath & "Country.dat"
            FTA(DFile, strCountry, "", strError, False)
            blnReadCountryFile = True
        End If

        'LLRRNNNCCCC L=location; R=region; N=number; C=county name
        County = Trim(County)
        ' County is trimmed first so that it compares with the trimmed name column. For example,
        ' with US, CO and "031", rows are skipped until the RA row carrying "US" and then the RB
        ' row carrying "CO". Each following RC row's columns 5-7 are then compared with "031".
        For i = LBound(strCountry) To UBound(strCountry)

            T = strCountry(i)
            If VB.Left(T, 2) = "RA" Then
                ' An RA row after the match starts another country, so the search ends there; the
                ' check comes before the code test for that reason.
                If blnC Then Exit For
                If VB.Mid(T, 5, 2) = Country Then blnC = True
            End If

            If blnC = True Then
                If VB.Left(T, 2) = "RB" Then
                    ' The next RB row after the matched state ends that state's rows.
                    If blnS Then Exit For
                    If VB.Mid(T, 5, 2) = State Then blnS = True
                End If
                If blnS = True Then
                    If VB.Left(T, 2) = "RC" Then
                        ' A FIPS match settles the county. blnF records that the code exists for
                        ' this state even when the name differs, which suppresses the invalid-FIPS
                        ' error at the end. The loop stops at the first match.
                        If VB.Mid(T, 5, 3) = FIPS Then
                            blnF = True                 'county is valid for FIPS (may or may not match name)
                            If Trim(VB.Mid(T, 9)) = County Then
                                blnCounty = True
                            Else
                                PrintLine(F2, "--(Error) County FIPS code [" & FIPS & "] does Not match ")
                                PrintLine(F2, TAB(11), "county full name [" & County & "]")
                                PrntSSNErr(F2)
                            End If
                            Exit For
                        ElseIf FIPS = "" And Trim(VB.Mid(T, 9)) = County Then
                            blnCounty = True
                            Exit For
                        End If
                    End If
                End If
            End If

        Next i

        ' The two checks are independent, so an unknown country also yields the state error,
        ' because no state can be matched without it.
        If blnC = False Then
            PrintLine(F2, "--(Error) Country [" & Country & "] Is invalid.")
            PrntSSNErr(F2)
        End If

        If blnS = False Then
            PrintLine(F2, "--(Error) State [" & State & "] Is invalid For country [" & Country & "].")
            PrntSSNErr(F2)
        End If

        ' A blank county is an error only for the listed pairs of country and state. Other
        ' countries, and US states outside the first list (BQ, JQ, TQ and WQ among them), may
        ' leave it blank.
        If Trim(County) = "" Then
            Select Case Country
                Case "CQ"
                    If State = "CQ" Then
                        PrintLine(F2, "--(Error) Island name Is blank.")
                        PrntSSNErr(F2)
                    End If
                Case "ES"
                    If State = "ES" Then
                        PrintLine(F2, "--(Error) County name Is blank.")
                        PrntSSNErr(F2)
                    End If
                Case "FM"
                    If State = "FM" Then
                        PrintLine(F2, "--(Error) County name Is blank.")
                        PrntSSNErr(F2)
                    End If
                Case "GT"
                    If State = "GT" Then
                        PrintLine(F2, "--(Error) County name Is blank.")
                        PrntSSNErr(F2)
                    End If
                Case "HO"
                    If State = "HO" Then
                        PrintLine(F2, "--(Error) County name Is blank.")
                        PrntSSNErr(F2)
                    End If
                Case "ML"
                    If State = "ML" Then
                        PrintLine(F2, "--(Error) County name Is blank.")
                        PrntSSNErr(F2)
                    End If
                Case "NU"
                    If State = "NU" Then
                        PrintLine(F2, "--(Error) County name Is blank.")
                        PrntSSNErr(F2)
                    End If
                Case "PW"
                    If State = "PW" Then
                        PrintLine(F2, "--(Error) County name Is blank.")
                        PrntSSNErr(F2)
                    End If
                Case "US"
                    Select Case State
                        Case "AK", "AL", "AR", "AS", "AZ", "CA", "CO", "DC", "DE", "FL", "GA", "GU", "HI", "IA", "ID", "IL", "IN", "KS", "KY", "LA", "MA", "MD", "ME", "MI", "MN", "MO", "MQ", "MS", "MT", "NC", "ND", "NE", "NH", "NJ", "NM", "NV", "NY", "OH", "OK", "OR", "PA", "PR", "RI", "SC", "SD", "TN", "TX", "UM", "UT", "VA", "VQ", "VT", "WA", "WI", "WV", "WY"
                            PrintLine(F2, "--(Error) County name Is blank.")
                            PrntSSNErr(F2)
                        Case "BQ", "JQ", "TQ", "WQ"
                    End Select
            End Select
        End If

        'FIPS does not have to match the county name (but they usually do), 
        'it just needs to be listed as a legit FIPS for the state and country
        If Trim(FIPS) <> "" And blnF = False Then
            ' Reached when a FIPS was given but no RC row under the matched state carried it. A
            ' FIPS that matched with a different name was already reported inside the loop.
            PrintLine(F2, "--(Error) County FIPS code [" & FIPS & "] Is invalid For country code [" & Country & "] And state code [" & State & "].")
            PrntSSNErr(F2)
        End If

    End Sub
    ''' <summary>
    ''' Returns True when a table line has strMonCat as its first character and the same trimmed
    ''' text as MCode from column 3 on. For example, the line "A DA" matches category "A" with code
    ''' " DA "; column 2 is skipped.
    ''' </summary>
    Public Function IsValidMonCode(ByRef strMonCat As String, ByRef MCode As String) As Boolean

        Static strCodes As String = ""
        Dim strArray() As String
        Dim i As Short
        Dim strError As String = ""
        Dim DFile As String

        ' The text is cached in a Static, and if the read leaves it empty, the next call tries the
        ' file again.
        If strCodes = "" Then
            DFile = SupportFilePath & "Monument_category.dat"
            FTS(DFile, strCodes, strError)
        End If

        IsValidMonCode = False
        strArray = Split(strCodes, vbCrLf)
        For i = LBound(strArray) To UBound(strArray)
            If Left(strArray(i), 1) = strMonCat And Trim(Mid(strArray(i), 3)) = Trim(MCode) Then
                IsValidMonCode = True
                Exit For
            End If
        Next i
        Exit Function

    End Function
    ''' <summary>
    ''' Appends every character of strText outside the allowed set to strBadChar, keeping repeats in
    ''' order, so "a$a" gives "a$a". The allowed set is space, " # &amp; ' ( ) * + , - . /, digits,
    ''' : ; =, and A-Z.
    ''' </summary>
    Private Sub FindBadCharText(ByRef strText As String, ByRef strBadChar As String, ByRef blnDblBlanks As Boolean)

        Dim i As Short
        Dim strChar As String

        ' Cleared on each call, so an empty result means every character passed.
        strBadChar = ""

        For i = 1 To Len(strText)
            strChar = Mid(strText, i, 1)
            Select Case Asc(strChar)
                Case 32     ' " "

                ' Codes 36 and 37 ($ and %) lie outside both this Case and the next range, so they
                ' are reported as bad.
                Case 34, 35     '"  #
                '36=$ 37=% 39=' 40=( 41=) 42=* 43=+ 44=, 45=- 46=. 47=/ 

                Case 38 To 47
                    '48 - 57 are numbers

                Case 48 To 57
                Case 58, 59  ': ;
                Case 61     '=
                Case 65 To 90   'A - Z

                ' Everything else, including lowercase letters and codes above 127, is collected.
                Case Else
                    strBadChar = strBadChar & strChar
            End Select
        Next i

        ' blnDblBlanks is only ever set to True here, never cleared. The caller's value must
        ' therefore start False for it to show that this text had two adjacent spaces.
        If InStr(1, strText, "  ") > 0 Then blnDblBlanks = True

    End Sub
End Module
