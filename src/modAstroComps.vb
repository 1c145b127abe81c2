' Computes sun and moon positions and the corrections built on them for a measured line between
' two points. Predict finds the line's midpoint and mid-run time, then converts local time to GMT
' with day_time. It gets a Julian day from GetJulian and a solar azimuth and zenith from
' GetSunPos, and passes these with the line's azimuth and length to getdt4 for the two
' temperatures. refrac and Prefract turn probe heights and temperatures into refraction terms.
' Astro5 separately projects lunar and solar tidal tilts onto a line azimuth.
Option Strict Off
Option Explicit On
Option Compare Binary
Module modAstroComps
	
	''' <summary>
	''' The sun is computed once, at the mid-time of the run. ThetaDeg (in degrees) and DistM
	''' from GeoInv are also passed to getdt4.
	''' </summary>
	Public Sub Predict(ByRef LatRad1 As Double, ByRef LonRad1 As Double, ByRef LatRad2 As Double, ByRef LonRad2 As Double, ByRef LocDate As Date, ByRef TZone As String, ByRef STime As Double, ByRef ETime As Double, ByRef MeanTemp As Double, ByRef MeanElev As Double, ByRef WCode As Short, ByRef SCode As Short, ByRef top_temp As Double, ByRef bot_temp As Double)
		Dim RunTime As Double
		Dim gmt As Double
		
		Dim Lat As Double
		Dim Lon As Double
		
		Dim SunLat As Double
		
		Dim JulianDay As Double
		Dim FirstDay As Date
		Dim Lam As Double
		Dim RtAscen As Double
		Dim Sun_Decl As Double
		Dim A As Double
		Dim b As Double
		
		Dim DistM As Double
		Dim ThetaDeg As Double
		Dim BkAzRad As Double
		
		Dim GmtDate As Date
		
		Dim DayOfYear As Integer
		
		' ThetaDeg comes back in radians and is converted to degrees only after GeoFwd has used
		' it.
		GeoInv(LatRad1, LonRad1, LatRad2, LonRad2, ThetaDeg, BkAzRad, DistM)
		' The forward step is given half of DistM from the first point. Its SunLat and Lam become
		' the Lat and Lon used for the sun.
		GeoFwd(LatRad1, LonRad1, SunLat, Lam, ThetaDeg, BkAzRad, DistM / 2)
		ThetaDeg = RadToDeg(ThetaDeg)
		Lat = RadToDeg(SunLat)
		Lon = RadToDeg(Lam)
		
		RunTime = (STime + ETime) / 2
		
		FirstDay = DateSerial(Year(LocDate), 1, 1)
		' January 1 counts as day 1, so 1 February gives 32.
		DayOfYear = DateDiff(DateInterval.Day, FirstDay, LocDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1
		
		'Get GMT time
		day_time(LocDate, RunTime, TZone, gmt, GmtDate)
		
		'Get Julian day number
		GetJulian(GmtDate, JulianDay, gmt)
		
		'Get sun position
		GetSunPos(JulianDay, Lat, Lon, A, b, RtAscen, Sun_Decl)
		
		'Get T_All
		getdt4(ThetaDeg, A, b, Sun_Decl, MeanTemp, MeanElev, DistM, gmt, Lat, Lon, DayOfYear, SCode, WCode, bot_temp, top_temp)
		
	End Sub
	''' <summary>
	''' The zone letter's position in the string, minus one, indexes TimeCorr, which runs from -12
	''' to +12. For example, "Z" is at position 13, which gives index 12 and no correction, while
	''' "A" gives -1. A letter missing from the string gives index -1, outside the array. Only a GMT
	''' of 24 or more moves GDate forward a day; a negative result stays negative and keeps
	''' LocDate's day.
	''' </summary>
	Public Sub day_time(ByRef LocDate As Date, ByRef LocTime As Double, ByRef TZone As String, ByRef gmt As Double, ByRef GDate As Date)
		Dim TZCnt As Short
		Dim TimeCorr(25) As Short
		
		TZCnt = InStr(1, "MLKIHGFEDCBAZNOPQRSTUVWXY", TZone, CompareMethod.Binary) - 1
		TimeCorr(0) = -12
		TimeCorr(1) = -11
		TimeCorr(2) = -10
		TimeCorr(3) = -9
		TimeCorr(4) = -8
		TimeCorr(5) = -7
		TimeCorr(6) = -6
		TimeCorr(7) = -5
		TimeCorr(8) = -4
		TimeCorr(9) = -3
		TimeCorr(10) = -2
		TimeCorr(11) = -1
		TimeCorr(12) = 0
		TimeCorr(13) = 1
		TimeCorr(14) = 2
		TimeCorr(15) = 3
		TimeCorr(16) = 4
		TimeCorr(17) = 5
		TimeCorr(18) = 6
		TimeCorr(19) = 7
		TimeCorr(20) = 8
		TimeCorr(21) = 9
		TimeCorr(22) = 10
		TimeCorr(23) = 11
		TimeCorr(24) = 12
		
		GDate = LocDate
		gmt = LocTime + TimeCorr(TZCnt)
		
		If gmt >= 24 Then
			gmt = gmt - 24
			GDate = DateAdd(DateInterval.Day, 1, GDate)
		End If
	End Sub
	''' <summary>
	''' The z0 terms are computed once and shared by the back-sight and fore-sight calls.
	''' Parenthesised arguments are passed as copies, so only R1 and R2 are written.
	''' </summary>
	Public Sub Prefract(ByRef bsd As Double, ByRef fsd As Double, ByRef blow As Double, ByRef flow As Double, ByRef z0 As Double, ByRef PRCorr As Double)
		Dim R1 As Double
		Dim R2 As Double
		
		Dim Z1 As Double
		Dim z6 As Double
		
		' CONPACT BODY
		' EQ A18
		Z1 = z0 ^ (-1 / 3)
		' EQ 18
		z6 = -0.5 * z0 ^ (2 / 3)
		
		Call correction((blow), (bsd), (z6), (Z1), (z0), R1)
		Call correction((flow), (fsd), (z6), (Z1), (z0), R2)
		
		PRCorr = R1 - R2
		
	End Sub
	'Untested Subroutine
	Private Sub correction(ByRef zlow As Double, ByRef sgtlen As Double, ByRef z6 As Double, ByRef Z1 As Double, ByRef z0 As Double, ByRef rlow As Double)
		
		'CONPACT BODY
		If zlow <= 0.4 Then
			rlow = 0
			Exit Sub
		End If
		' Near z0 the general formula divides by almost zero. This branch is its limit: sgtlen
		' squared times half the bracket's second derivative, -1/3·z0^(-4/3).
		If Math.Abs(z0 - zlow) < 0.0001 Then
			rlow = sgtlen * sgtlen * (-1 / 3) * z0 ^ (-4 / 3) / 2
		Else
			
			Dim R As Double
			Dim Z2 As Double
			
			'EQ A19
			R = sgtlen / (z0 - zlow)
			R = R * R
			
			'EQ A15
			Z2 = 1.5 * zlow ^ (2 / 3)
			
			'EQ A17
			Dim Z3 As Double
			Z3 = Z1 * zlow
			' Worked: z0 = 8, zlow = 1, sgtlen = 7 gives Z1 = 0.5, z6 = -2, R = 1, Z2 = 1.5 and Z3
			' = 0.5, so rlow = -1. The bracket and its slope both vanish when zlow equals z0.
			rlow = R * (Z2 - Z3 + z6)
			
		End If
	End Sub
	Public Sub refrac(ByRef bot_probe_ht As Double, ByRef bot_temp As Double, ByRef top_probe_ht As Double, ByRef top_temp As Double, ByRef par_refrac As Double, ByRef Elev As Double, ByRef refcor As Double)
		
		' Equal heights would make the inverse-cube-root difference below zero, so zero is
		' returned first.
		If top_probe_ht = bot_probe_ht Then
			refcor = 0
			Exit Sub
		End If
		
		Dim tg As Double
		Dim tavrad As Double
		Dim tp As Double
		Dim Prefrac As Double
		
		' tg is the mean probe temperature, and tavrad adds 0.0065 per unit of Elev plus 273.15 to
		' give kelvin.
		tg = (top_temp + bot_temp) / 2
		
		'@  CALCULATE THE AIR TEMPERATURE
		tavrad = tg + 0.0065 * Elev + 273.15
		
		'        CALCULATE THE PRESSURE
		Prefrac = (1 - 0.0065 * Elev / tavrad) ^ 5.256848
		
		'@  Calculate the refractive index as a function of average pressure and air temp.
		tp = 0.000001 * Prefrac * (0.933 - 0.0064 * (tg - 20))
		
		'Estimates the refractive correction
		If top_probe_ht <> 0 And bot_probe_ht <> 0 Then
			' A zero height goes to the else branch because zero raised to -1/3 is infinite.
			refcor = tp * par_refrac * ((top_temp - bot_temp) / ((top_probe_ht ^ (-1 / 3)) - (bot_probe_ht ^ (-1 / 3))))
		Else
			refcor = 0
		End If
		
	End Sub
	''' <summary>
	''' January and February count as months 13 and 14 of the previous year, and C is the Gregorian
	''' century term. Worked: 1 January 2000 at gmt 12 gives D 1999, e 13, b 19 and C -13. Then
	''' 2452653 + 428 + 1 - 13 - 1524.5 + 0.5 = 2451545, which makes tt1 zero in GetSunPos.
	''' </summary>
	Public Sub GetJulian(ByRef GDate As Date, ByRef JulianDay As Double, ByRef gmt As Double)
		Dim A As Double
		Dim b As Double
		Dim C As Double
		Dim D As Double
		Dim e As Double
		
		'Calculate the Julian Day, D is calendar year; e is month; A is day;
		'gmt is GMT in hours
		D = Year(GDate)
		e = Month(GDate)
		A = DateAndTime.Day(GDate)
		If e <= 2 Then
			D = D - 1
			e = e + 12
		End If
		b = Int(D / 100)
		C = 2 - b + Int(b / 4)
		JulianDay = Int(365.25 * (D + 4716)) + Int(30.6001 * (e + 1)) + A + C - 1524.5 + gmt / 24
	End Sub
	Public Sub GetSunPos(ByRef JulianDay As Double, ByRef Lat As Double, ByRef Lon As Double, ByRef SunAzi As Double, ByRef SunZen As Double, ByRef RtAscen As Double, ByRef Sun_Decl As Double)
		
		'Calculates solar position for the Julian day and location (lat, lon in degrees)
		'The output results are solar azimuth, solar zenith,
		'right ascension, and solar declination
		
		Dim SinLat As Double
		Dim TanAzi As Double
		Dim CosLat As Double
		Dim SinDec As Double
		Dim CosDec As Double
		Dim TanDec As Double
		Dim Lrhour As Double
		Dim Lrtime As Double
		Dim SinLmo As Double
		Dim CosLmo As Double
		Dim CosZen As Double
		
		Dim tt1 As Double
		Dim SunMeanLon As Double
		Dim SunMeanAnom As Double
		Dim ST As Double
		Dim ToD As Double

		
		Dim jde As String
		Dim PtPos As Short
        'Added to check for missing coordinates, and exit the subroutine
        If Lat = 0 Or Lon = 0 Then
            Exit Sub
        End If
		
        SinLat = Math.Sin(Deg2Rad((Lat)))
        CosLat = Math.Cos(Deg2Rad((Lat)))
		
		'  Calculates solar position simple method
		
		'Direct http://aa.usno.navy.mil/publications/docs/c18.html
		
		tt1 = (JulianDay - 2451545) / 36525
		SunMeanLon = 280.46646 + (36000.76983 * tt1) + (0.0003032 * tt1 ^ 2)
		SunMeanAnom = 357.52911 + (35999.05029 * tt1) - (0.0001537 * tt1 ^ 2)
		Dim CeC As Double
		CeC = (1.914602 - (0.004817 * tt1) - (0.000014 * tt1 ^ 2)) * Math.Sin(Deg2Rad((SunMeanAnom)))
		Dim Cea As Double
		Cea = 0.019993 - (0.000101 * tt1)
		Dim Cev As Double
		Cev = 0.000289
		Dim VSC As Double
		VSC = 2 * SunMeanAnom
		Dim CU As Double
		CU = CeC + (Cea * Math.Sin(Deg2Rad((VSC))))
		VSC = 3 * SunMeanAnom
		Dim CERM As Double
		CERM = CU + (Cev * Math.Sin(Deg2Rad((VSC))))
		Dim T9 As Double
		' T9 is the mean longitude plus an equation of centre built from sines of one, two and
		' three times the mean anomaly.
		T9 = SunMeanLon + CERM
		Dim PhiSOp As Double
		PhiSOp = 125.04 - (1934.136 * tt1)
		Dim S5 As Double
		S5 = T9 - 0.00569 - (0.00478 * Math.Sin(Deg2Rad((PhiSOp))))
		Dim thet As Double
		thet = Circle360((S5))
		Dim Oq As Double
		' The obliquity polynomial is in arcseconds; dividing by 3600 gives degrees.
		Oq = ((84381.448 - (46.815 * tt1) - (0.00059 * tt1 ^ 2) + (0.001813 * tt1 ^ 3)) / 3600) + (0.00256 * Math.Cos(Deg2Rad((PhiSOp))))
		RtAscen = Rad2Deg(Math.Atan2(Math.Cos(Deg2Rad((Oq))) * Math.Sin(Deg2Rad((thet))), (Math.Cos(Deg2Rad((thet))))))
		RtAscen = Circle360((RtAscen))
		Sun_Decl = Rad2Deg(Math.Asin(Math.Sin(Deg2Rad((Oq))) * Math.Sin(Deg2Rad((thet)))))
		
		SinDec = Math.Sin(Deg2Rad((Sun_Decl)))
		CosDec = Math.Cos(Deg2Rad((Sun_Decl)))
		TanDec = Math.Tan(Deg2Rad((Sun_Decl)))
		' The Julian day's fraction is cut from its Str text, and adding 0.5 moves the count from
		' noon to midnight. Example: a fraction of .25 gives 0.75 × 86400 = 64800 s, which is 18
		' hours. A value with no decimal point gives a fraction of 0.
		jde = Str(JulianDay)
		PtPos = InStr(1, jde, ".", CompareMethod.Binary)
		
		If PtPos = 0 Then
			jde = "0"
		Else
			jde = Mid(jde, PtPos)
		End If
		Lrtime = (Val(jde) + 0.5) * 24# * 3600#
		
		'Calculate the hour-angle of the sun and the estimated right ascention
		ToD = 24110.54841 + (8640184.812866 * tt1) + (0.093104 * tt1 ^ 2) - (0.0000062 * tt1 ^ 3)
		ST = Hour24((ToD + (1.00273790935 * Lrtime)) / 3600)
		
		Dim Tgn As Double
		Tgn = (ST * 15#) - RtAscen
		Lrhour = Circle360((Tgn))
		
		' Cosine is even, so CosLmo, and therefore CosZen, is the same in both branches. The first
		' branch folds a negative arctangent up by 180; the second subtracts its Atan2 result from
		' 360.
		If Lrhour < Lon Then
			SinLmo = Math.Sin(Deg2Rad((Lon - Lrhour)))
			CosLmo = Math.Cos(Deg2Rad((Lon - Lrhour)))
			TanAzi = SinLmo / (CosLat * TanDec - SinLat * CosLmo)
			SunAzi = Rad2Deg((Math.Atan((TanAzi))))
			If SunAzi < 0.0# Then
				SunAzi = SunAzi + 180#
			End If
		Else
			SinLmo = Math.Sin(Deg2Rad((Lrhour - Lon)))
			CosLmo = Math.Cos(Deg2Rad((Lrhour - Lon)))
			SunAzi = Rad2Deg((Math.Atan2(SinLmo, CosLat * TanDec - SinLat * CosLmo)))
			SunAzi = 360# - SunAzi
		End If
		
		CosZen = SinLat * SinDec + (CosLat * CosDec * CosLmo)
		SunZen = Rad2Deg((Math.Acos(CosZen)))
		
	End Sub
	''' <summary>
	''' Whole turns are added or subtracted until the angle lies in 0 to 360 inclusive: -30 gives
	''' 330, 725 gives 5, and 360 stays 360. The argument is ByRef, so a variable passed without
	''' parentheses is changed too.
	''' </summary>
	Public Function Circle360(ByRef AngDeg As Double) As Double
		If AngDeg < 0 Then
			Do Until AngDeg >= 0
				AngDeg = AngDeg + 360
			Loop 
		ElseIf AngDeg > 360 Then 
			Do Until AngDeg <= 360
				AngDeg = AngDeg - 360
			Loop 
		End If
        Return AngDeg
	End Function
	''' <summary>
	''' This wraps the same way as Circle360 but into 0 to 24 inclusive, taking one loop pass per 24
	''' hours out of range.
	''' </summary>
	Public Function Hour24(ByRef dblHours As Double) As Double
		If dblHours < 0 Then
			Do Until dblHours >= 0
				dblHours = dblHours + 24
			Loop 
		ElseIf dblHours > 24 Then 
			Do Until dblHours <= 24
				dblHours = dblHours - 24
			Loop 
		End If
        Return dblHours
	End Function
	''' <summary>
	''' From date, GMT and position it derives the moon's and sun's tidal terms, zeniths and
	''' azimuths, all returned in radians. It then scales their components along AzRad by the line
	''' length to get AstroCorrMM.
	''' </summary>
	Public Sub Astro5(ByRef GDate As Date, ByRef gmt As Double, ByRef PhiRad As Double, ByRef LamRad As Double, ByRef Elev As Double, ByRef AzRad As Double, ByRef DistKM As Double, ByRef AzSunRad As Double, ByRef ZenSunRad As Double, ByRef AzMoonRad As Double, ByRef ZenMoonRad As Double, ByRef AstroCorrMM As Double)
		Dim Yr As Short
		Dim JulDat As Date
		Dim doy As Short
		Dim LeapDays As Short
		Dim Q As Double
		Dim t As Double
		Dim Tmp As Double
		
		Dim SinLat As Double
		Dim CosLat As Double
		'Distance from observer to center of the Earth
		Dim RadDeg As Double
		
		Dim MoonLon As Double
		Dim MoonPerig As Double
		Dim SunLon As Double
		Dim MoonNode As Double
		Dim SinA As Double
		Dim CosA As Double
		Dim SinB As Double
		Dim CosB As Double
		Dim SinC As Double
		Dim CosC As Double
		Dim K1 As Double
		Dim MoonInvDist As Double
		Dim HourAng As Double
		Dim SinObl As Double
		Dim CosObl As Double
		Dim SinNode As Double
		Dim CosNode As Double
		Dim CosInc As Double
		Dim SinInc As Double
		Dim SinNu As Double
		Dim CosNu As Double
		Dim Nu As Double
		Dim SinXi As Double
		Dim CosXi As Double
		Dim Xi As Double
		Dim MoonTrue As Double
		Dim MoonHA As Double
		Dim CosZenMoon As Double
		Dim SinZenMoon As Double
		Dim MoonTide As Double
		
		Dim Ecc As Double
		Dim SunPerig As Double
		Dim InvA As Double
		Dim SunInvDist As Double
		Dim SunHA As Double
		Dim SunTrue As Double
		Dim CosZenSun As Double
		Dim SinZenSun As Double
		Dim SunTide As Double
		
		Dim SinDecMoon As Double
		Dim CosDecMoon As Double
		Dim SinRA As Double
		Dim CosRA As Double
		Dim RtAsc As Double
		Dim MoonSinAz As Double
		Dim MoonCosAz As Double
		Dim SinDecSun As Double
		Dim CosDecSun As Double
		Dim SunSinAz As Double
		Dim SunCosAz As Double
		
		Dim MoonAngle As Double
		Dim SunAngle As Double
		Dim DistCM As Double
		
		Yr = Year(GDate)
		JulDat = DateSerial(Yr, 1, 1)
		doy = DateDiff(DateInterval.Day, JulDat, GDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1
		LeapDays = Int((Yr - 1901) / 4.0#)
		Q = LeapDays
		' Example: Yr 1901, doy 1 and gmt 12 give LeapDays 0 and t = 366/36525, about 0.01002.
		t = ((gmt + 12) / 24 + (doy - 1) + (Yr - 1900) * 365.0# + Q) / 36525
		SinLat = Math.Sin(PhiRad)
		CosLat = Math.Cos(PhiRad)
		
		'   calculate the distance from the spheriod to the core of the earth
		RadDeg = 637838800.0# / Math.Sqrt(0.006738 * SinLat * SinLat + 1) + Elev * 100
		
		'   Mean longitude of the moon
		Tmp = 1336 * t
		' Only the fractional part of 1336·t is kept, times 360, so whole revolutions never enter
		' the sum. The sun's longitude drops whole multiples of 360 the same way, while the node
		' subtracts its fraction.
		Q = Math.Floor(Tmp)
		MoonLon = ((0.000001888888889 * t + 0.002525) * t + 307.892) * t + (Tmp - Q) * 360 + 270.4374222
		'   Mean longitude of the lunar perigee
		Tmp = t * 11
		Q = Math.Floor(Tmp)
		MoonPerig = ((-0.0000125 * t - 0.01034444444444) * t + 109.0322055) * t + (Tmp - Q) * 360 + 334.328019444
		'   Mean longitude of the sun
		Tmp = 36000.7689 * t
		Q = Math.Floor(Tmp / 360)
		SunLon = 0.0003025 * t * t + Tmp - Q * 360 + 279.69667778
		'   Longitude of the moon's ascending node
		Tmp = 5 * t
		Q = Math.Floor(Tmp)
		MoonNode = ((0.0000022222222222 * t + 0.002105555555) * t - 134.1423972) * t + 259.1825333333 - 360 * (Tmp - Q)
		
		'**********************************
		'  Calculate the distance to the moon
		SinA = Math.Sin(DegToRad(MoonLon - MoonPerig))
		CosA = Math.Cos(DegToRad(MoonLon - MoonPerig))
		SinB = Math.Sin(DegToRad(MoonLon + MoonPerig - 2 * SunLon))
		CosB = Math.Cos(DegToRad(MoonLon + MoonPerig - 2 * SunLon))
		SinC = Math.Sin(DegToRad(2 * (MoonLon - SunLon)))
		CosC = Math.Cos(DegToRad(2 * (MoonLon - SunLon)))
		K1 = 2.6093076799522522E-11
		' CosA squared minus SinA squared is the cosine of twice angle A in this inverse-distance
		' series.
		MoonInvDist = 1 / 38440200000.0# + K1 * (0.05489972 * CosA + 0.0030139792560783998 * (CosA * CosA - SinA * SinA) + 0.007700097477899999 * CosB + 0.005595638415999999 * CosC)
		
		'  Hour angle of the mean sun at the observer
		Tmp = gmt
		' Adding 24 below gmt 12 keeps gmt - 12 non-negative: gmt 6 becomes 30, giving 270 degrees
		' before the longitude is subtracted.
		If Tmp < 12 Then Tmp = Tmp + 24
		HourAng = 15 * (Tmp - 12) - RadToDeg(LamRad)
		'  Obliquity of the ecliptic
		Tmp = ((0.0000005555555556 * t - 0.000001666666667) * t - 0.0130125) * t + 23.452294443
		SinObl = Math.Sin(DegToRad(Tmp))
		CosObl = Math.Cos(DegToRad(Tmp))
		SinNode = Math.Sin(DegToRad(MoonNode))
		CosNode = Math.Cos(DegToRad(MoonNode))
		CosInc = 0.9959709407 * CosObl - 0.0896765581 * SinObl * CosNode
		SinInc = Math.Sqrt(1 - CosInc * CosInc)
		SinNu = 0.0896765581 * SinNode / SinInc
		CosNu = Math.Sqrt(1 - SinNu * SinNu)
		Nu = RadToDeg(Math.Atan2(SinNu, CosNu))
		SinXi = SinObl * SinNode / SinInc
		CosXi = CosNode * CosNu + SinNode * SinNu * CosObl
		' An exact zero cosine sets Xi to ±90 by the sign of SinXi. A negative Xi is then moved
		' into 0 to 360.
		If CosXi = 0 Then
			Xi = 90 * SinXi / Math.Abs(SinXi)
		Else
			Xi = RadToDeg(Math.Atan2(SinXi, CosXi))
		End If
		If Xi < 0 Then Xi = Xi + 360
		
		'**********************************
		'  Calculate the zenith angle of the moon
		Tmp = MoonLon - MoonNode + Xi
		MoonTrue = DegToRad(Tmp) + 0.1098 * SinA + 0.0037675125 * (SinA * CosA * 2) + 0.0154002735 * SinB + 0.007694002822 * SinC
		MoonHA = HourAng + SunLon - Nu
		SinA = Math.Sin(MoonTrue)
		MoonTrue = RadToDeg(MoonTrue)
		CosA = Math.Cos(DegToRad(MoonTrue - MoonHA))
		CosZenMoon = SinLat * SinInc * SinA + CosLat * ((1 + CosInc) / 2 * CosA + Math.Cos(DegToRad(MoonTrue + MoonHA)) * (1 - CosInc) / 2)
		ZenMoonRad = Math.Acos(CosZenMoon)
		' The cap keeps the square root's argument from going negative when rounding pushes the
		' cosine above 1.
		If CosZenMoon > 1 Then CosZenMoon = 1
		SinZenMoon = Math.Sqrt(1 - CosZenMoon * CosZenMoon)
		MoonTide = 7.35737685E+18 * RadDeg * MoonInvDist ^ 3 * (2 * SinZenMoon * CosZenMoon + RadDeg * MoonInvDist * (5 * CosZenMoon ^ 2 - 1) * SinZenMoon)
		
		'**********************************
		'  Calculate the zenith angle of the sun
		Ecc = (-0.000000126 * t - 0.0000418) * t + 0.01675104
		SunPerig = ((0.000003333333333 * t + 0.0004527778) * t + 1.719175) * t + 281.2208333
		InvA = 1 / (14950000000000.0# * (1 - Ecc * Ecc))
		SinB = Math.Sin(DegToRad(SunLon - SunPerig))
		CosB = Math.Cos(DegToRad(SunLon - SunPerig))
		SunInvDist = 6.688963210702342E-14 + InvA * Ecc * CosB
		' MoonHA already includes SunLon minus Nu, so adding Nu gives HourAng + SunLon.
		SunHA = MoonHA + Nu
		SunTrue = DegToRad(SunLon) + 2 * Ecc * SinB
		SinA = Math.Sin(SunTrue)
		SunTrue = RadToDeg(SunTrue)
		CosB = Math.Cos(DegToRad(SunTrue + SunHA))
		CosZenSun = SinLat * SinObl * SinA + CosLat * ((1 + CosObl) * Math.Cos(DegToRad(SunTrue - SunHA)) / 2 + CosB * (1 - CosObl) / 2)
		SinZenSun = Math.Sqrt(1 - CosZenSun * CosZenSun)
		SunTide = 1.9939965E+26 * RadDeg * SunInvDist ^ 3 * (2 * SinZenSun * CosZenSun)
		
		'**********************************
		'  Azimuth of the moon
		SinDecMoon = SinInc * Math.Sin(DegToRad(MoonTrue))
		CosDecMoon = Math.Cos(Math.Asin(SinDecMoon))
		SinRA = Math.Sin(DegToRad(MoonTrue)) * CosInc / CosDecMoon
		CosRA = Math.Cos(DegToRad(MoonTrue)) / CosDecMoon
		RtAsc = RadToDeg(Math.Atan2(SinRA, CosRA))
		MoonSinAz = -CosDecMoon * Math.Sin(DegToRad(MoonHA - RtAsc)) / SinZenMoon
		MoonCosAz = (SinDecMoon * CosLat - CosDecMoon * Math.Cos(DegToRad(MoonHA - RtAsc)) * SinLat) / SinZenMoon
		If MoonCosAz > 1 Then
			MoonCosAz = 1
		ElseIf MoonCosAz < -1 Then
			MoonCosAz = -1
		End If
		' The sine's sign picks the sign of the arccosine, and negatives are shifted by 2π, so
		' azimuths lie in 0 to 2π. The clamps keep Acos inside its domain.
		If MoonSinAz >= 0 Then
			AzMoonRad = Math.Acos(MoonCosAz)
		Else
			AzMoonRad = -Math.Acos(MoonCosAz)
		End If
		If AzMoonRad < 0 Then AzMoonRad = AzMoonRad + 2 * Math.PI
		
		'  Azimuth of the sun
		SinDecSun = SinObl * SinA
		CosDecSun = Math.Cos(Math.Asin(SinDecSun))
		SinRA = CosObl * Math.Sin(DegToRad(SunTrue)) / CosDecSun
		CosRA = Math.Cos(DegToRad(SunTrue)) / CosDecSun
		RtAsc = Math.Atan2(SinRA, CosRA)
		SunSinAz = -CosDecSun * Math.Sin(DegToRad(SunHA - RadToDeg(RtAsc))) / SinZenSun
		SunCosAz = (SinDecSun * CosLat - CosDecSun * Math.Cos(DegToRad(SunHA - RadToDeg(RtAsc))) * SinLat) / SinZenSun
		If SunCosAz < -1 Then
			SunCosAz = -1
		ElseIf SunCosAz > 1 Then
			SunCosAz = 1
		End If
		If SunSinAz >= 0 Then
			AzSunRad = Math.Acos(SunCosAz)
		ElseIf SunSinAz < 0 Then
			AzSunRad = -Math.Acos(SunCosAz)
		End If
		If AzSunRad < 0 Then AzSunRad = AzSunRad + 2 * Math.PI
		
		'**********************************
		'  Calculate the effects
		MoonAngle = MoonTide / 980.39
		' Both tides use the same divisor. Each cosine of body azimuth minus AzRad takes the
		' component along the line, and DistKM becomes centimetres (×100000) before the factor 7
		' is applied.
		SunAngle = SunTide / 980.39
		DistCM = 100000 * DistKM
		
		AstroCorrMM = 7 * DistCM * (Math.Tan(MoonAngle) * Math.Cos(AzMoonRad - AzRad) + Math.Tan(SunAngle) * Math.Cos(AzSunRad - AzRad))
		ZenSunRad = Math.Acos(CosZenSun)
		
	End Sub
End Module
