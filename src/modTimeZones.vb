Option Strict Off
Option Explicit On
Module modTimeZones

    Public Sub GetTimeZoneInfo(ByVal strReportFileName As String)

        Dim timeZones As System.Collections.ObjectModel.ReadOnlyCollection(Of TimeZoneInfo) = TimeZoneInfo.GetSystemTimeZones()
        ' The report file is overwritten, not appended to.
        Dim sw As New System.IO.StreamWriter(strReportFileName, False)

        For Each tz As TimeZoneInfo In timeZones
            Dim hasDST As Boolean = tz.SupportsDaylightSavingTime
            Dim offsetFromUtc As TimeSpan = tz.BaseUtcOffset
            sw.WriteLine("ID: {0}", tz.Id)
            sw.WriteLine("   Display Name: {0, 40}", tz.DisplayName)
            sw.WriteLine("   Standard Name: {0, 39}", tz.StandardName)
            ' Write adds no line end, so the has/does not have text continues the daylight name
            ' line.
            sw.Write("   Daylight Name: {0, 39}", tz.DaylightName)
            sw.Write(IIf(hasDST, "   ***Has ", "   ***Does Not Have "))
            sw.WriteLine("Daylight Saving Time***")
            Dim adjustRules() As TimeZoneInfo.AdjustmentRule
            ' Hours and Minutes both carry the sign, so UTC-03:30 prints "-3 hours, -30 minutes".
            Dim offsetString As String = String.Format("{0} hours, {1} minutes", offsetFromUtc.Hours, offsetFromUtc.Minutes)
            sw.WriteLine("   Offset from UTC: {0, 40}", offsetString)
            adjustRules = tz.GetAdjustmentRules()
            sw.WriteLine("   Number of adjustment rules: {0, 26}", adjustRules.Length)
            If adjustRules.Length > 0 Then
                sw.WriteLine("   Adjustment Rules:")
                For Each rule As TimeZoneInfo.AdjustmentRule In adjustRules
                    Dim transTimeStart As TimeZoneInfo.TransitionTime = rule.DaylightTransitionStart
                    Dim transTimeEnd As TimeZoneInfo.TransitionTime = rule.DaylightTransitionEnd
                    sw.WriteLine("      From {0} to {1}", rule.DateStart, rule.DateEnd)
                    sw.WriteLine("      Delta: {0}", rule.DaylightDelta)
                    ' Floating rules give a weekday in week 1 to 5 of a month, where 5 means the
                    ' last such weekday. Fixed rules give a day of the month.
                    If Not transTimeStart.IsFixedDateRule Then
                        sw.WriteLine("      Begins at {0:t} on {1} of week {2} of {3}", transTimeStart.TimeOfDay, transTimeStart.DayOfWeek, transTimeStart.Week, MonthName(transTimeStart.Month, False))
                        sw.WriteLine("      Ends at {0:t} on {1} of week {2} of {3}", transTimeEnd.TimeOfDay, transTimeEnd.DayOfWeek, transTimeEnd.Week, MonthName(transTimeEnd.Month, False))
                    Else
                        sw.WriteLine("      Begins at {0:t} on {1} {2}", transTimeStart.TimeOfDay, transTimeStart.Day, MonthName(transTimeStart.Month, False))
                        sw.WriteLine("      Ends at {0:t} on {1} {2}", transTimeEnd.TimeOfDay, transTimeEnd.Day, MonthName(transTimeEnd.Month, False))
                    End If
                Next
            End If
        Next

        sw.Close()

    End Sub
	
	''' <summary>
	''' Returns the TZ1 and TZ2 letters and blnDST for a place and date. ErrMsg is cleared on entry
	''' and set only for a year outside the table.
	''' </summary>
	Sub GetTZ(ByVal strCountry As String, ByVal strState As String, ByVal strCounty As String, ByVal dtObs As Date, ByRef TZ1 As String, ByRef TZ2 As String, ByRef blnDST As Boolean, ByRef ErrMsg As String)
		
		Dim strText, TimeStart, TimeEnd, yr As String
		Dim dst As Short
		Dim filenumber As Short
		Static pastCountry As String = ""
		Static pastState As String = ""
		Static pastCounty As String = ""
		Static TZ1Std As String = ""
		Static TZ2Dst As String = ""
		Static TZ1Dst As String = ""
		Static TZ2Std As String = ""
		Static region As String = ""
		
		strText = ""
		TimeStart = ""
		TimeEnd = ""
		yr = ""
		ErrMsg = ""
		
        ' Cached results are reused only when country, state and county all match the last call,
        ' and Indiana is always read again from the file. Every cached letter is cleared before
        ' the scan, and so is region, so a blank region column falls back to the US default.
        If (strCountry <> pastCountry) Or (strState <> pastState) Or (strCounty <> pastCounty Or strState = "IN") Then
            pastCountry = ""
            pastState = ""
            pastCounty = ""
            TZ1Std = ""
            TZ1Dst = ""
            TZ2Std = ""
            TZ2Dst = ""
            region = ""

            filenumber = FreeFile()
            FileOpen(filenumber, SupportFilePath + "TimeZones.dat", OpenMode.Input)
            Do Until EOF(filenumber)
                strText = LineInput(filenumber)
                ' The file must list a country row before its state rows, and a state row before
                ' its county rows, because state and county rows are only tested after the level
                ' above has matched. Columns 5-6 hold the code, 70 the standard TZ1 letter, 72 the
                ' daylight TZ1 letter, 74 the standard TZ2 letter, 76 the daylight TZ2 letter and
                ' 80 on the region (US, EU, MEXICO, ...).
                If Left(strText, 2) = "RA" And Mid(strText, 5, 2) = strCountry Then 'Find the Country level data
                    pastCountry = strCountry
                    If Trim(Mid(strText, 70, 1)) <> "" Then 'If standard time is given at the country level, then use it.
                        TZ1Std = Mid(strText, 70, 1)
                        TZ1Dst = Mid(strText, 72, 1)
                        TZ2Std = Mid(strText, 74, 1)
                        TZ2Dst = Mid(strText, 76, 1)
                        region = Trim(Mid(strText, 80))
                        Exit Do
                    End If
                ElseIf pastCountry = strCountry Then 'State level data
                    If Left(strText, 2) = "RB" And Mid(strText, 5, 2) = strState Then
                        pastState = strState
                        If Trim(Mid(strText, 70, 1)) <> "" Then 'Is standard time assigned at the state level?
                            TZ1Std = Mid(strText, 70, 1)
                            TZ1Dst = Mid(strText, 72, 1)
                            TZ2Std = Mid(strText, 74, 1)
                            TZ2Dst = Mid(strText, 76, 1)
                            If (Trim(Mid(strText, 80, 2)) <> "") Then
                                region = Trim(Mid(strText, 80))
                            End If
                            Exit Do
                        End If
                    End If
                    If pastState = strState Then 'County level data
                        ' After trimming columns 9-68 the match is exact, so the county must be
                        ' given in the same case and spelling as the file.
                        If (Left(strText, 2) = "RC" And Trim(Mid(strText, 9, 60)) = strCounty) Then 'County level data
                            pastCounty = strCounty
                            'Is standard time assigned at the county level?
                            'states now go immediately to county level, so assign standard time here
                            TZ1Std = Mid(strText, 70, 1)
                            TZ1Dst = Mid(strText, 72, 1)
                            TZ2Std = Mid(strText, 74, 1)
                            TZ2Dst = Mid(strText, 76, 1)
                            If (Trim(Mid(strText, 80, 2)) <> "") Then
                                region = Trim(Mid(strText, 80))
                            End If
                            Exit Do
                        End If
                    End If
                End If
            Loop

            FileClose(filenumber)
        End If

        yr = dtObs.ToString("yyyy")
		If region = "" Then
			region = "US" 'Assume US if no Region designator is provided.
		End If
		
		Select Case region
			Case "US"
				' Four-digit years compare correctly as strings. Code 6 starts on the last Sunday
				' in April, 1 on the first Sunday in April, 2 on the second Sunday in March and 3
				' on the last Sunday in March.
				If yr < "1987" Then
					dst = 6
				ElseIf yr > "1986" And yr < "2007" Then 
					dst = 1
				Else
					dst = 2
				End If
				
			Case "THULE", "BAHAMAS", "MEXICO"
				dst = 1
				
			Case "EU", "RUSSIA", "AZER"
				dst = 3
				
		End Select

		
		' Each case groups years whose Sundays from March to November fall on the same dates, and
		' only 1976 to 2030 are listed. Any other year sets ErrMsg and returns with TZ1, TZ2 and
		' blnDST unchanged.
		Select Case yr
			Case "1976", "1982", "1993", "1999", "2004", "2010", "2021", "2027"
				Select Case dst
					Case 1
						TimeStart = "04/04/" & yr
						TimeEnd = "10/31/" & yr
					Case 2
						TimeStart = "03/14/" & yr
						TimeEnd = "11/07/" & yr
					Case 3
						TimeStart = "03/28/" & yr
						TimeEnd = "10/31/" & yr
					Case 6
						TimeStart = "04/25/" & yr
						TimeEnd = "10/31/" & yr
				End Select
				
			Case "1977", "1983", "1988", "1994", "2005", "2011", "2016", "2022"
				Select Case dst
					Case 1
						TimeStart = "04/03/" & yr
						TimeEnd = "10/30/" & yr
					Case 2
						TimeStart = "03/13/" & yr
						TimeEnd = "11/06/" & yr
					Case 3
						TimeStart = "03/27/" & yr
						TimeEnd = "10/30/" & yr
					Case 6
						TimeStart = "04/24/" & yr
						TimeEnd = "10/30/" & yr
				End Select
				
			Case "1978", "1989", "1995", "2000", "2006", "2017", "2023", "2028"
				Select Case dst
					Case 1
						TimeStart = "04/02/" & yr
						TimeEnd = "10/29/" & yr
					Case 2
						TimeStart = "03/12/" & yr
						TimeEnd = "11/05/" & yr
					Case 3
						TimeStart = "03/26/" & yr
						TimeEnd = "10/29/" & yr
					Case 6
						TimeStart = "04/30/" & yr
						TimeEnd = "10/29/" & yr
				End Select
				
			Case "1979", "1984", "1990", "2001", "2007", "2012", "2018", "2029"
				Select Case dst
					Case 1
						TimeStart = "04/01/" & yr
						TimeEnd = "10/28/" & yr
					Case 2
						TimeStart = "03/11/" & yr
						TimeEnd = "11/04/" & yr
					Case 3
						TimeStart = "03/25/" & yr
						TimeEnd = "10/28/" & yr
					Case 6
						TimeStart = "04/29/" & yr
						TimeEnd = "10/28/" & yr
				End Select
				
			Case "1980", "1986", "1997", "2003", "2008", "2014", "2025"
				Select Case dst
					Case 1
						TimeStart = "04/06/" & yr
						TimeEnd = "10/26/" & yr
					Case 2
						TimeStart = "03/09/" & yr
						TimeEnd = "11/02/" & yr
					Case 3
						TimeStart = "03/30/" & yr
						TimeEnd = "10/26/" & yr
					Case 6
						TimeStart = "04/27/" & yr
						TimeEnd = "10/26/" & yr
				End Select
				
			Case "1981", "1987", "1992", "1998", "2009", "2015", "2020", "2026"
				Select Case dst
					Case 1
						TimeStart = "04/05/" & yr
						TimeEnd = "10/25/" & yr
					Case 2
						TimeStart = "03/08/" & yr
						TimeEnd = "11/01/" & yr
					Case 3
						TimeStart = "03/29/" & yr
						TimeEnd = "10/25/" & yr
					Case 6
						TimeStart = "04/26/" & yr
						TimeEnd = "10/25/" & yr
				End Select
				
            Case "1985", "1991", "1996", "2002", "2013", "2019", "2024", "2030"
                Select Case dst
                    Case 1
                        TimeStart = "04/07/" & yr
                        TimeEnd = "10/27/" & yr
                    Case 2
                        TimeStart = "03/10/" & yr
                        TimeEnd = "11/03/" & yr
                    Case 3
                        TimeStart = "03/31/" & yr
                        TimeEnd = "10/27/" & yr
                    Case 6
                        TimeStart = "04/28/" & yr
                        TimeEnd = "10/27/" & yr
                End Select

            Case Else
                ErrMsg = "Unable to determine time zone"
                Exit Sub

        End Select

        ' The start and end strings are month/day/year and convert to midnight. The whole start
        ' day therefore counts as daylight time, and any moment after midnight on the end day
        ' counts as standard time. For example, 10/31/1976 00:00 is daylight and 10/31/1976 08:00
        ' is standard.
        If dtObs >= Date.ParseExact(TimeStart, "MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) And dtObs <= Date.ParseExact(TimeEnd, "MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) Then 'Is DST, so use the DST time zone abbreviations
            TZ1 = TZ1Dst
            TZ2 = TZ2Dst
            blnDST = True
        Else 'Not DST, so use the standard time zone abbreviations
            TZ1 = TZ1Std
            TZ2 = TZ2Std
            blnDST = False
        End If
        ' Before 2006 these Indiana counties override the file. Clark, Dearborn, Floyd, Harrison
        ' and Ohio use Q in summer and R otherwise. The second list uses R in summer and S
        ' otherwise. Every other county is R all year with no daylight time. The summer window is
        ' still the one computed above.
        If (strState = "IN" And dtObs < "01/01/2006") Then 'Special major exceptions for Indiana time prior to 1/1/2006
            Select Case strCounty

                Case "CLARK", "DEARBORN", "FLOYD", "HARRISON", "OHIO"
                    If dtObs >= Date.ParseExact(TimeStart, "MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) And dtObs <= Date.ParseExact(TimeEnd, "MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) Then
                        TZ1 = "Q"
                        TZ2 = "Q"
                        blnDST = True
                    Else
                        TZ1 = "R"
                        TZ2 = "R"
                        blnDST = False
                    End If

                Case "JASPER", "LAKE", "LAPORTE", "NEWTON", "PORTER", "STARKE", "GIBSON", "POSEY", "SPENCER", "VANDERBURGH", "WARRICK"
                    If dtObs >= Date.ParseExact(TimeStart, "MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) And dtObs <= Date.ParseExact(TimeEnd, "MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) Then
                        TZ1 = "R"
                        TZ2 = "R"
                        blnDST = True
                    Else
                        TZ1 = "S"
                        TZ2 = "S"
                        blnDST = False
                    End If

                Case Else
                    TZ1 = "R"
                    TZ2 = "R"
                    blnDST = False

            End Select
        End If

        ' A row whose daylight letter equals its standard letter never reports daylight time,
        ' whatever the date, and TZ1 and TZ2 stay as already chosen.
        If TZ1Dst = TZ1Std Then 'Force these to be no DST, as is the case for MEXICO
            blnDST = False
        End If

    End Sub

    Public Function tzCode() As String

        Dim lcReturn As String
        Dim mz As TimeZone
        Dim intReturn As Short

        mz = TimeZone.CurrentTimeZone
        ' Val reads the offset text up to the first colon, so "-05:00:00" gives -5 and any minutes
        ' are dropped. The negated hours map to letters: 5 gives Chr(82) "R", -3 gives Chr(67)
        ' "C", and -10 gives Chr(75) "K", skipping J. The offset is taken at Now, so it includes
        ' daylight time.
        intReturn = -Val(mz.GetUtcOffset(Now).ToString)
        If intReturn = 0 Then
            lcReturn = "Z"
        ElseIf intReturn > 0 Then
            lcReturn = Chr(intReturn + 77)
        ElseIf intReturn > -10 Then
            lcReturn = Chr(64 - intReturn)
        Else
            lcReturn = Chr(65 - intReturn)
        End If

        tzCode = lcReturn

    End Function

    Public Function DaysToDate(ByVal DaysSince1900 As Double) As Date

        Dim Date1900 As Date
        Dim intUtcOffset As Short
        Dim mz As TimeZone
        Dim DateRet As Date
        Dim Secs As Double
        Dim Frction As Double


        'Intentionally left hard coded

        mz = TimeZone.CurrentTimeZone
        ' Here the offset is not negated, so UTC-5 gives -5, which is added as hours at the end.
        intUtcOffset = Val(mz.GetUtcOffset(Now).ToString)


        ' Day 0 is 12/30/1899, so 1 is 12/31/1899 and 2 is 1/1/1900.
        Date1900 = #12/30/1899#
  
        Frction = Frac(DaysSince1900)
        Secs = Frction * 24 * 3600
        ' DateAdd ignores the fraction for a day interval, so the time of day comes only from
        ' Secs. One extra second is added, then the current local offset.
        DateRet = DateAdd(DateInterval.Day, DaysSince1900, Date1900)
        DateRet = DateAdd(DateInterval.Second, Secs + 1, DateRet)
        DateRet = DateAdd(DateInterval.Hour, intUtcOffset, DateRet)
        DaysToDate = DateRet

    End Function

    Public Sub GetTZNames(ByVal blnDST As Boolean, ByVal TZLetter As String, ByRef TZName As String)

        'http://en.wikipedia.org/wiki/List_of_time_zones

        'Reference

        'A	UTC+01:00	Alpha Time Zone (obs—see note above)
        'B	UTC+02:00	Bravo Time Zone (obs—see note above)
        'C	UTC+03:00	Charlie Time Zone (obs—see note above)
        'D	UTC+04:00	Delta Time Zone (obs—see note above)
        'E	UTC+05:00	Echo Time Zone (obs—see note above)
        'F	UTC+06:00	Foxtrot Time Zone (obs—see note above)
        'G	UTC+07:00	Golf Time Zone (obs—see note above)
        'H	UTC+08:00	Hotel Time Zone (obs—see note above)
        'I	UTC+09:00	India Time Zone (obs—see note above)
        'K	UTC+10:00	Kilo Time Zone (obs—see note above)
        'L	UTC+11:00	Lima Time Zone (obs—see note above)
        'M	UTC+12:00	Mike Time Zone (obs—see note above)
        'N	UTC−01:00	November Time Zone (Azores observes)
        'O	UTC−02:00	Oscar Time Zone
        'P	UTC−03:00	Papa Time Zone (PST) (Observes, not including COT/BOT/VET)
        'Q	UTC−04:00	Quebec Time Zone (AST) (EST, CST, PVT)
        'R	UTC−05:00	Romeo Time Zone (CST) (MST, CDT, ECT)
        'S	UTC−06:00	Sierra Time Zone (MST) (MDT)
        'T	UTC−07:00	Tango Time Zone (PDT) (AKST)
        'U	UTC−08:00	Uniform Time Zone (AKDT)
        'V	UTC−09:00	Victor Time Zone (HAST, HST?) - no special name?
        'W	UTC−10:00	Whiskey Time Zone
        'X	UTC−11:00	X-ray Time Zone
        'Y	UTC−12:00	Yankee Time Zone
        'Z	UTC±00:00	Zulu Time Zone (UTC)

        Select Case TZLetter

            ' A daylight zone shares its offset with the standard zone one hour to its east, so
            ' the name depends on blnDST. Letters not listed, including A-I, L, N, O and P, give
            ' "Unknown Time Zone".
            Case "K"
                TZName = "Chamorro Standard Time"

            Case "M"
                TZName = "Wake Standard Time"

            Case "Q"
                If blnDST = True Then
                    TZName = "Eastern Daylight Saving Time"
                Else
                    TZName = "Atlantic Standard Time"
                End If

            Case "R"
                If blnDST = True Then
                    TZName = "Central Daylight Saving time"
                Else
                    TZName = "Eastern Standard Time"
                End If

            Case "S"
                If blnDST = True Then
                    TZName = "Mountain Daylight Saving Time"
                Else
                    TZName = "Central Standard Time"
                End If

            Case "T"
                If blnDST = True Then
                    TZName = "Pacific Daylight Saving Time"
                Else
                    TZName = "Mountain Standard Time"
                End If

            Case "U"
                If blnDST = True Then
                    TZName = "Alaska Daylight Saving Time"
                Else
                    TZName = "Pacific Standard Time"
                End If

            Case "V"
                If blnDST = True Then
                    TZName = "Aleutian Daylight Saving Time"
                Else
                    TZName = "Alaska Standard Time"
                End If

            Case "W"
                TZName = "Aleutian/Hawaii Standard Time"

            Case "X"
                TZName = "Samoa Standard Time"

            Case "Y"
                TZName = "Yankee Time Zone"

            Case "Z"
                TZName = "UTC"

            Case Else
                TZName = "Unknown Time Zone"

        End Select

    End Sub
	
End Module
