' Estimates two temperature values, th1 and th2, around the input tr. The inputs are sun and
' viewing geometry, site latitude and longitude, time of day, a day number and two small flags. On
' the first call LoadWArrays fills five raw coefficient tables and remap reorders them into the
' working arrays alb, C, cover, Temp and wet, which then stay in module state for all later calls.
' Each getdt4 call has gen_coeff build 147 position and season basis terms, takes dot products
' with the working tables, and feeds the sums through sunrise timing, a diurnal sine model and a
' viewing-angle factor into one value V. V picks the formula for the spread dth, which is then
' capped and optionally scaled before th1 and th2 are written.
Option Strict Off
Option Explicit On
Module modGetdt4


    ''' <summary>
    ''' Set once the tables have been loaded and remapped, so every later getdt4 call skips that
    ''' work; the tables are module-level and shared by all callers.
    ''' </summary>
    Private booRunOnce As Boolean
    ''' <summary>
    ''' Used three ways in getdt4: as the cover weight in cx, as part of the divisor in the
    ''' logarithmic dth formulas, and as the multiplier that shrinks dth when V is positive and sc
    ''' is below 1.
    ''' </summary>
    Private Const VK As Double = 0.4
    ''' <summary>
    ''' Together with YZERO, the centre subtracted before dividing by 30, so a site 30 degrees from
    ''' the centre on either axis maps to plus or minus 1.
    ''' </summary>
    Private Const XZERO As Short = 265
    Private Const YZERO As Short = 37


    'These W arrays are long. Their contents are loaded at the bottom of this file.
    '------------------------------------------------------------------------
    Private ReadOnly x_alb(147) As Double
    ''' <summary>
    ''' Raw tables in loaded order; each holds three 49-entry blocks at offsets 0, 49 and 98 that
    ''' line up with gen_coeff's plain, sine-scaled and cosine-scaled terms. Index 147 exists
    ''' because of the declared bound but is never written or read.
    ''' </summary>
    Private ReadOnly x_c(147) As Double
    Private ReadOnly x_cover(147) As Double
    Private ReadOnly x_temp(147) As Double
    Private ReadOnly x_wet(147) As Double
    '------------------------------------------------------------------------


    Private ReadOnly alb(147) As Double
	''' <summary>
	''' Working copies filled by remap so that entry k pairs with a(k) from gen_coeff in the dot
	''' products of getdt4.
	''' </summary>
	Private ReadOnly C(147) As Double
	Private ReadOnly cover(147) As Double
	Private ReadOnly Temp(147) As Double
	Private ReadOnly wet(147) As Double


    'Wrap an angle in degrees into the 0-360 range.
    Private Function circ(ByRef a As Double) As Double
        If a < 0 Then
            Do While a < 0
                a = a + 360
            Loop
        ElseIf a > 360 Then
            Do While a > 360
                a = a - 360
            Loop
        End If
        Return a
    End Function

    ''' <summary>
    ''' Only th1 and th2 are written; the other arguments are only read, and azs is wrapped through
    ''' a local copy. Angles az12_d, azs, zds_d, decs_d, latd and lond are in degrees and gmt is in
    ''' hours. dh is set against 1000 * DistKM in Atan2, nd sets the seasonal rotation, wc picks
    ''' cfac and sc below 1 enables the final scaling.
    ''' </summary>
    Public Sub getdt4(ByRef az12_d As Double, ByRef azs As Double, ByRef zds_d As Double, ByRef decs_d As Double, ByRef tr As Double, ByRef dh As Double, ByRef DistKM As Double, ByRef gmt As Double, ByRef latd As Double, ByRef lond As Double, ByRef nd As Integer, ByRef sc As Short, ByRef wc As Short, ByRef th1 As Double, ByRef th2 As Double)
        ' Basis terms from gen_coeff; only indices 0 to 146 are filled and summed.
        Dim a(147) As Double
        Dim cz, azr, az2r, sazr As Double
        Dim daz As Double
        Dim El As Double
        Dim elDeg As Double
        Dim stl As Double
        Dim ctr As Double
        Dim czr As Double
        Dim sh2 As Double
        Dim ch2 As Double
        Dim bb As Double
        Dim shri As Double
        Dim Y As Double
        Dim X As Double
        Dim Sw As Double
        Dim of2 As Double
        Dim tescdt As Double
        Dim tscdt As Double
        Dim tedt As Double
        Dim dtmax As Double
        Dim U As Double
        Dim sb As Double
        Dim cb As Double
        Dim fx As Double
        Dim fy As Double
        Dim dcw, tpsi, dco, dcc, dxd As Double
        Dim nn As Short
        Dim Sp As Double
        Dim dt As Double
        Dim ss, phase As Double
        Dim scz As Double
        Dim V As Double
        Dim cx, dtr, ax, fww, FWP As Double
        Dim tk, ex, scl, dth, yy As Double
        Dim cfac As Double

        ' LoadWArrays must run before remap because remap copies out of the x_ tables; in the
        ' other order the working arrays would be filled with zeros.
        If Not booRunOnce Then
            LoadWArrays()

            'Remap from specified training sites onto ideal diamond.
            remap()

            booRunOnce = True
        End If

        ' azr comes from az12_d, daz from decs_d and El from zds_d. daz feeds the sunrise hour
        ' angle, while El feeds the viewing cosine and the elevation cut-offs below.
        azr = Deg2Rad(az12_d)
        daz = Deg2Rad(decs_d)
        El = Deg2Rad(zds_d)

        'Normalise latitude to +-1 about 37 degrees (range +-30 degrees).
        Y = (latd - YZERO) / 30
        'Normalise longitude to +-1 about 265 degrees (range +-30 degrees).
        X = (360 - lond - XZERO) / 30

        'Avoid divide by zero condition (rare).
        If System.Math.Abs(Y) < 0.0006 Then Y = 0.0006
        ' The clamp replaces the value instead of keeping its sign, so -0.0003 becomes +0.0006.
        ' Example: latd 52 and lond 100 give Y = (52 - 37) / 30 = 0.5 and X = (360 - 100 - 265) /
        ' 30 = -0.1667, both far from the threshold.
        If System.Math.Abs(X) < 0.0006 Then X = 0.0006

        ' a is filled in place; the sums below depend on a and the working tables sharing the same
        ' index layout.
        gen_coeff(a, X, Y, nd)

        'Calculate coefficients for wetness, cover, albedo and the base constant.
        cz = 0
        czr = 0
        scz = 0
        ctr = 0
        ' Each pass adds one basis term weighted by all four tables. cz, czr, scz and ctr are
        ' therefore smooth functions of X, Y and nd, evaluated at this site and day.
        For nn = 0 To 146
            cz += a(nn) * wet(nn)
            czr += a(nn) * cover(nn)
            scz += a(nn) * alb(nn)
            ctr += a(nn) * C(nn)
        Next nn

        'wetness fraction
        If cz < 0 Then cz = 0
        'restrict cover to 1/10 of original 1-10 range
        czr = 0.1 * czr

        ' Latitude in radians, used only in the hour-angle formula.
        dtr = Deg2Rad(latd)

        'Time of sun rise and set calculations
        'Hour angle
        sb = -System.Math.Sin(daz) * System.Math.Sin(dtr) / (System.Math.Cos(daz) * System.Math.Cos(dtr))
        ' sb is minus the product of the tangents of daz and latitude. Acos turns it into the
        ' half-day hour angle in degrees, and dividing by 15 gives hours. With daz 0, sb is 0,
        ' Acos gives 90 degrees and tscdt is 6 hours. If sb lies outside -1 to 1, Math.Acos
        ' returns NaN, which carries into every later result.
        tscdt = Rad2Deg(System.Math.Acos(sb)) / 15
        ' Hours relative to local noon: gmt minus lond / 15, raised once by 24 if negative, then
        ' minus 12. gmt 18 and lond 90 give 18 - 6 = 12, so fy = 0; gmt 3 and lond 90 give -3 + 24
        ' - 12 = 9.
        fy = gmt - lond / 15
        If fy < 0 Then fy = fy + 24
        fy = fy - 12

        'Sun azimuth in radians
        sazr = azs
        ' sazr is a copy of azs, so circ wraps the copy and the caller's azs is untouched.
        circ(sazr)
        sazr = Deg2Rad(sazr)

        ' tedt is the half-day shortened by tescdt. With tscdt 6, tedt is 5.5 hours and dtmax = pi
        ' * ctr / 1320. When tscdt is 0.5, tedt is zero and dtmax, fww and shri become infinite or
        ' NaN, since Double division raises no error.
        tescdt = 0.5
        tedt = tscdt - tescdt
        dtmax = System.Math.PI * ctr / (4 * tedt * 60)

        ' Hours from noon on either side; it gates dxd and dcc to zero outside the window of tedt
        ' hours around noon.
        stl = System.Math.Abs(fy)
        'angle in vertical viewing plane
        If DistKM = 0 Then
            ' With zero distance the viewing angle is forced to zero, so the view is treated as
            ' horizontal.
            fx = 0
        Else
            'Angle perceived by camera
            fx = System.Math.Atan2(dh, 1000 * DistKM)
        End If

        ' Reverse of azr, wrapped down once into the 0 to 2 pi range.
        az2r = azr + System.Math.PI
        If az2r > 2 * System.Math.PI Then az2r = az2r - 2 * System.Math.PI
        ' azimuth angle between sun and object in horizontal plane
        dcw = sazr - az2r
        ' A negative dh gives a negative fx, which makes the forward azimuth azr the reference
        ' instead of the reverse one. After this, only the magnitude of fx is used.
        If fx < 0 Then dcw = sazr - azr
        fx = System.Math.Abs(fx)

        ' cb is 90 degrees minus El, back in radians, so sin(cb) equals cos(El); it is the divisor
        ' for FWP below.
        elDeg = Rad2Deg(El)
        cb = Deg2Rad(90 - elDeg)
        ' dco combines El, fx and dcw by the spherical cosine rule. With fx 0 it reduces to
        ' cos(El), and with El 0 to cos(fx).
        dco = System.Math.Cos(El) * System.Math.Cos(fx) + System.Math.Sin(El) * System.Math.Sin(fx) * System.Math.Cos(dcw)
        'normalised time
        scz = scz + ((stl / tscdt) ^ 2) * 0.15

        ' cloud cover coefficient
        cx = -0.5 + VK * czr
        ' base parameter for a linear model for predicting dt
        fww = dtmax * System.Math.Sin(System.Math.PI * (fy + tedt) / (2 * tedt))

        ' The division by sin(cb) is skipped when cb or dco is below 0.01, keeping a near-zero
        ' divisor out of FWP. Otherwise fww is scaled by dco / sin(cb), which is exactly 1 when fx
        ' is 0.
        If (cb < 0.01) Or (dco < 0.01) Then
            ax = (1 - scz + cx) * fww - 0.037
        Else
            FWP = fww * dco / System.Math.Sin(cb)
            ax = (1 - scz + cx) * FWP - 0.037
        End If


        ' Equals 10 * dtmax * (1 - czr), so cover 0 gives 10 * dtmax and cover 1 gives zero.
        bb = dtmax / 1.5 * (1 - czr) * 15


        ' Rises linearly with wetness, from 0.033 at cz 0 to 0.36 at cz 10.266. cz was clamped at
        ' zero, so Sp is at least 0.033 and the square root below stays real.
        Sp = 0.033 + 0.327 * cz / 10.266

        ' With tedt 5.5, shri = 18.8496 / 55, about 0.343 per hour of fy.
        shri = 18.84955592153876 / (10 * tedt)

        ' ch2 and sh2 enter only the dt formula below.
        ch2 = 1.6
        sh2 = 0.2

        ' With Sp 0.033, dt = sqrt(1.0053 / 47.52), about 0.145; wetter sites give a smaller dt.
        dt = System.Math.Sqrt(System.Math.PI * ch2 * sh2 / (1440 * Sp))

        phase = 0.9424777960769379

        ' phase and the literal are equal, so ss is exactly 0 at fy = -tedt for any tedt and about
        ' 1.885 at noon. With shri 0.343, ss passes pi about 3.7 hours after noon.
        ss = shri * fy + phase + 0.9424777960769379

        ' Outside 0 to pi, sin(ss) is negative; bb is cut to a tenth there, so that negative part
        ' adds ten times less to dxd.
        If (ss < 0) Or (ss > System.Math.PI) Then
            bb = bb / 10
        End If
        dxd = 1.41421 * Sp * dt * bb * System.Math.Sin(ss)
        ' dxd is the product of 1.41421, Sp, dt, bb and the sine, and is forced to zero more than
        ' tedt hours from noon.
        If stl > tedt Then dxd = 0

        'transform to temperatures
        dcc = (ax * (0.3 + 0.7 * cz / 10.266))
        If stl > tedt Then dcc = 0
        ' dcc is 30 percent of ax plus up to 70 percent more with wetness. It is dropped outside
        ' the noon window and when El exceeds 1.5 radians.
        If El > 1.5 Then dcc = 0

        ' The sign of V and the 69.7 threshold pick the branch below. For example, ax 0.2 with dxd
        ' 0.05 and dcc 0.1 gives V = 697 * 0.05 = 34.85, the blended logarithmic case.
        V = 697 * (ax - dxd - dcc)

        ' 1200 here; times VK it gives the 480 divisor in the logarithmic formulas, and squared it
        ' divides inside the scl formula.
        tpsi = 1.2 * 1000

        ' Enters only the scl formula.
        U = 9.80616
        'sample height 1 and 2
        Sw = 0.5
        ' Sw and of2 are the two heights for th1 and th2; their ratio 5 gives the ln(5), about
        ' 1.609, in the logarithmic branch.
        of2 = 2.5

        ' For V at or above 69.7, tk is tr plus 273.16. Since ex is -1/3, 1 / -ex is 3 and the
        ' power is a cube root. Each height gets scl times the power difference from 1.5, plus
        ' -0.0098 per unit of height, so a height of exactly 1.5 would give tr. Because Sw^ex is
        ' above 1.5^ex and of2^ex is below it, th2 ends below th1 and dth is negative.
        If V >= 69.7 Then
            tk = tr + 273.16
            ex = -1 / 3
            scl = 1 / -ex * ((V ^ 2) * tk / (tpsi ^ 2 * U)) ^ (-ex)
            th1 = scl * (Sw ^ ex - 1.5 ^ ex) - 0.0098 * (Sw - 1.5) + tr
            th2 = scl * (of2 ^ ex - 1.5 ^ ex) - 0.0098 * (of2 - 1.5) + tr
            dth = th2 - th1
        Else
            ' wc below 2 gives cfac 0.356, which makes the blend term in the 0 < V < 69.7 case
            ' vanish.
            If wc < 2 Then
                cfac = 0.356
            Else
                cfac = 0.524
            End If
            If V <= 0 Then
                ' For V at or below 0, the spread is positive and proportional to -V. V = -69.7
                ' with cfac 0.356 gives 69.7 * 1.609 / 480 / 0.356, about 0.656.
                dth = -V * (System.Math.Log(of2 / Sw) / (tpsi * VK)) / cfac
            Else
                yy = -V * System.Math.Log(of2 / Sw) / (tpsi * VK)
                ' yy is negative here. The result moves from yy / cfac as V nears 0 to yy / 0.356
                ' as V nears 69.7, so dth meets the V <= 0 formula at zero.
                dth = yy / 0.356 - yy * ((cfac - 0.356) / (cfac * 0.356)) * ((69.7 - V) / 69.7)
            End If
            ' th1 and th2 sit dth / 2 below and above tr, so a negative dth puts th2 below th1.
            th1 = tr - dth / 2
            th2 = tr + dth / 2
        End If

        ' Any dth above 0.2 is capped to 0.2, and an El above the limit forces 0.2 even when dth
        ' was smaller or negative. A negative dth otherwise passes through. th1 and th2 are
        ' rebuilt around tr, replacing the height-profile values of the V >= 69.7 branch.
        If (dth > 0.2) Or (El > 1.7435839227423353) Then
            dth = 0.2
            th1 = tr - dth / 2
            th2 = tr + dth / 2
        End If

        'Reduce the difference by a scale factor.
        If (V > 0) And (sc < 1) Then
            dth = VK * dth
            th1 = tr - dth / 2
            th2 = tr + dth / 2
        End If
    End Sub

	''' <summary>
	''' Copies each raw table into its working array through the permutation in d. Grid position a,
	''' b maps to k = 7a + b and takes source entry d(a, b) - 1, and the same move repeats for the
	''' blocks at offsets 49 and 98. Each of the values 1 to 49 appears once in the 7 by 7 part of
	''' d, so every slot 0 to 146 is written and no source entry is used twice.
	''' </summary>
	Private Sub remap()

		Dim a As Short
		Dim b As Short
		Dim k As Short
		Dim G As Integer
		Dim d(,) As Integer
		Dim i As Short
        ' The values follow a pattern: for b >= a the value is b * b + 2a + 1, and for a > b it is
        ' a * a + 2b + 2. For example, d(2, 1) = 4 + 2 + 2 = 8; row 7 and column 7 stay unused.
        ReDim d(7, 7)
        'Map the specified training sites onto the ideal m*n diamond plot.
        d(0, 0) = 1
		d(0, 1) = 2
		d(0, 2) = 5
		d(0, 3) = 10
		d(0, 4) = 17
		d(0, 5) = 26
		d(0, 6) = 37
		d(1, 0) = 3
		d(1, 1) = 4
		d(1, 2) = 7
		d(1, 3) = 12
		d(1, 4) = 19
		d(1, 5) = 28
		d(1, 6) = 39
		d(2, 0) = 6
		d(2, 1) = 8
		d(2, 2) = 9
		d(2, 3) = 14
		d(2, 4) = 21
		d(2, 5) = 30
		d(2, 6) = 41
		d(3, 0) = 11
		d(3, 1) = 13
		d(3, 2) = 15
		d(3, 3) = 16
		d(3, 4) = 23
		d(3, 5) = 32
		d(3, 6) = 43
		d(4, 0) = 18
		d(4, 1) = 20
		d(4, 2) = 22
		d(4, 3) = 24
		d(4, 4) = 25
		d(4, 5) = 34
		d(4, 6) = 45
		d(5, 0) = 27
		d(5, 1) = 29
		d(5, 2) = 31
		d(5, 3) = 33
		d(5, 4) = 35
		d(5, 5) = 36
		d(5, 6) = 47
		d(6, 0) = 38
		d(6, 1) = 40
		d(6, 2) = 42
		d(6, 3) = 44
		d(6, 4) = 46
		d(6, 5) = 48
		d(6, 6) = 49

		For a = 0 To 6
			For b = 0 To 6
				' Example: a 1 and b 0 give k 7 and G 2, so alb(7), alb(56) and alb(105) take
				' x_alb(2), x_alb(51) and x_alb(100). gen_coeff stores X^a * Y^b at 7a + b, so a
				' is the X power of each remapped slot and b its Y power.
				k = 7 * a + b
				G = d(a, b) - 1
				For i = 0 To 98 Step 49
					alb(k + i) = x_alb(G + i)
					C(k + i) = x_c(G + i)
					cover(k + i) = x_cover(G + i)
					Temp(k + i) = x_temp(G + i)
					wet(k + i) = x_wet(G + i)
				Next
			Next
		Next
	End Sub


	' generate the list of 49 possible 4th order coefficients in terms of fundamental coeff.
	Private Sub gen_coeff(ByRef a() As Double, ByRef X As Double, ByRef Y As Double, ByRef nd As Integer)
		' Fills a with the 49 products X^i * Y^j at index 7i + j, then repeats them scaled by the
		' sine and cosine of a seasonal angle at offsets 49 and 98. The angle is (nd + 10) * 360 /
		' 365 - 90 degrees. nd 80 gives about -1.23 degrees, so sd is about -0.0215, cd about
		' 0.9998, and the sine block nearly vanishes.
		Dim cd, sd, U As Double
        U = nd + 10
        U = U * 360 / 365 - 90
        sd = System.Math.Sin(Deg2Rad(U))
        cd = System.Math.Cos(Deg2Rad(U))
        ' rotation factor for that days coeffs
        Dim k As Short

        'Use sets of 49 elements to map out the coefficients.
        k = 0
        a(k) = 1
        a(k + 49) = sd
        a(k + 98) = cd

        ' For k 1 to 6, a(k) becomes Y^k, the pure Y powers; each step also fills its sine and
        ' cosine copies.
        For k = 1 To 6
            a(k) = Y * a(k - 1)
            a(k + 49) = sd * a(k)
            a(k + 98) = cd * a(k)
        Next k

        ' Each step multiplies the entry seven places back by X, so a(7i + j) = X^i * Y^j, up to
        ' X^6 * Y^6 at index 48. With X -0.1667 and Y 0.5, a(8) = X * Y = -0.0833 and a(57) = sd *
        ' a(8).
        For k = 7 To 48
            a(k) = X * a(k - 7)
            a(k + 49) = sd * a(k)
            a(k + 98) = cd * a(k)
        Next k
    End Sub

    ''' <summary>
    ''' Fills entries 0 to 146 of each raw table in the order remap reads them: in each table, 0 to
    ''' 48, 49 to 97 and 98 to 146 are the plain, sine and cosine blocks. It runs once, guarded by
    ''' booRunOnce, and must come before remap.
    ''' </summary>
    Private Sub LoadWArrays()
        ' x_alb ends up in alb, whose dot product gives scz, which lowers ax.
        x_alb(0) = 0.2125664937
        x_alb(1) = 0.3383845216
        x_alb(2) = -0.2209823429
        x_alb(3) = -0.0898815104
        x_alb(4) = 0.5323972187
        x_alb(5) = -0.1101313078
        x_alb(6) = 3.4878289471
        x_alb(7) = 1.2333592138
        x_alb(8) = 10.8602409366
        x_alb(9) = 0.3799714536
        x_alb(10) = 0.6245942379
        x_alb(11) = 6.039007148
        x_alb(12) = -0.5033261491
        x_alb(13) = -19.6161013171
        x_alb(14) = -7.761798593
        x_alb(15) = 1.5523584321
        x_alb(16) = 1.1031925476
        x_alb(17) = 0.7603885218
        x_alb(18) = -21.68751516
        x_alb(19) = -5.6498993761
        x_alb(20) = -186.0291131171
        x_alb(21) = -40.9046292814
        x_alb(22) = 54.1365323499
        x_alb(23) = 42.2957165383
        x_alb(24) = 605.032882655
        x_alb(25) = -3.6342759988
        x_alb(26) = -0.5280406999
        x_alb(27) = -31.7507269987
        x_alb(28) = 3.071183629
        x_alb(29) = 80.1670713247
        x_alb(30) = -0.5516162938
        x_alb(31) = 24.6522368497
        x_alb(32) = -32.7629522393
        x_alb(33) = -54.2498084907
        x_alb(34) = 42.701677722
        x_alb(35) = 27.097684312
        x_alb(36) = -12.3496731453
        x_alb(37) = -1.0200688821
        x_alb(38) = 44.0917363062
        x_alb(39) = 9.360757118
        x_alb(40) = 721.5065817791
        x_alb(41) = 16.7302338317
        x_alb(42) = -177.9566031761
        x_alb(43) = -85.9382464768
        x_alb(44) = -2370.0013276242
        x_alb(45) = -185.3717041371
        x_alb(46) = -10.0939587112
        x_alb(47) = 13.9920417934
        x_alb(48) = 1189.2417215439
        ' Start of the x_alb block weighted by gen_coeff's sine-scaled terms.
        x_alb(49) = -0.0403549171
        x_alb(50) = -0.2548658653
        x_alb(51) = 0.0374982026
        x_alb(52) = 0.4229333841
        x_alb(53) = -0.7051879323
        x_alb(54) = -0.274687181
        x_alb(55) = -1.9790710543
        x_alb(56) = -0.5042953716
        x_alb(57) = 6.2393649931
        x_alb(58) = -1.3248476498
        x_alb(59) = 0.0445492519
        x_alb(60) = -7.8975002006
        x_alb(61) = -3.2291598088
        x_alb(62) = 17.1059835963
        x_alb(63) = 9.0049246352
        x_alb(64) = 37.0350744576
        x_alb(65) = 2.7659778972
        x_alb(66) = 0.8467058697
        x_alb(67) = 26.6847711839
        x_alb(68) = -2.6133541212
        x_alb(69) = -19.4598461278
        x_alb(70) = 0.7916715721
        x_alb(71) = -133.0965827794
        x_alb(72) = 19.0370217214
        x_alb(73) = -209.96826613
        x_alb(74) = 8.4798606163
        x_alb(75) = -0.1838851564
        x_alb(76) = 36.5317971701
        x_alb(77) = 4.5749886
        x_alb(78) = -122.5705898179
        x_alb(79) = -21.7428527174
        x_alb(80) = -104.1201400172
        x_alb(81) = -9.3509358784
        x_alb(82) = 403.0123267742
        x_alb(83) = 211.3586880159
        x_alb(84) = -174.0577132467
        x_alb(85) = -5.1534682019
        x_alb(86) = -0.622271168
        x_alb(87) = -80.8495082992
        x_alb(88) = 5.3953476626
        x_alb(89) = 26.8094537827
        x_alb(90) = -29.5046537591
        x_alb(91) = 381.7066185646
        x_alb(92) = 37.4743606178
        x_alb(93) = 127.7121648903
        x_alb(94) = 393.005709701
        x_alb(95) = -223.7901892279
        x_alb(96) = -1484.9841322886
        x_alb(97) = 1352.0348512158
        ' Start of the x_alb block weighted by the cosine-scaled terms.
        x_alb(98) = 0.0060424928
        x_alb(99) = 0.0285627619
        x_alb(100) = 0.0357413159
        x_alb(101) = -0.0405373115
        x_alb(102) = 0.0127152446
        x_alb(103) = 0.1169938244
        x_alb(104) = -0.9293322691
        x_alb(105) = -0.0753280217
        x_alb(106) = -3.6522037366
        x_alb(107) = 0.2783090227
        x_alb(108) = -0.2089858723
        x_alb(109) = 0.5714943241
        x_alb(110) = 1.1386447235
        x_alb(111) = -3.0444828301
        x_alb(112) = 1.7963755084
        x_alb(113) = -15.6138183506
        x_alb(114) = 0.6321121587
        x_alb(115) = -0.3954325526
        x_alb(116) = 6.8203705785
        x_alb(117) = 1.6497809932
        x_alb(118) = 35.1963538099
        x_alb(119) = 7.5579154139
        x_alb(120) = 3.0239350634
        x_alb(121) = -7.4002244573
        x_alb(122) = -70.6447358381
        x_alb(123) = -1.7810399027
        x_alb(124) = 0.2472349385
        x_alb(125) = -4.9427690616
        x_alb(126) = -2.3322937538
        x_alb(127) = 26.8363736587
        x_alb(128) = 4.7182400969
        x_alb(129) = 73.27661564
        x_alb(130) = 18.7123440645
        x_alb(131) = -45.9501348404
        x_alb(132) = -57.624083234
        x_alb(133) = -68.9534296779
        x_alb(134) = -2.6724620557
        x_alb(135) = 0.3471758415
        x_alb(136) = -16.886887827
        x_alb(137) = -2.9020241924
        x_alb(138) = -111.0756846933
        x_alb(139) = 3.0812309999
        x_alb(140) = -68.5254382707
        x_alb(141) = -1.9923642876
        x_alb(142) = 285.7472930394
        x_alb(143) = 13.342276663
        x_alb(144) = 205.3252371049
        x_alb(145) = 157.1639646944
        x_alb(146) = -344.3058042494
        ' x_c ends up in C and gives ctr, which sets dtmax and through it fww and bb.
        x_c(0) = 386.1768047
        x_c(1) = -37.25399169
        x_c(2) = -221.9243811
        x_c(3) = 280.4572202
        x_c(4) = -805.0805694
        x_c(5) = -70.42526455
        x_c(6) = 2725.349245
        x_c(7) = -3612.9585
        x_c(8) = 20863.01367
        x_c(9) = -1269.091348
        x_c(10) = 510.0399957
        x_c(11) = -3722.295716
        x_c(12) = -1412.453723
        x_c(13) = 36911.40114
        x_c(14) = -27500.88987
        x_c(15) = 38033.88894
        x_c(16) = 6055.03052
        x_c(17) = 891.1522147
        x_c(18) = -38183.22279
        x_c(19) = 11433.63692
        x_c(20) = -316335.0452
        x_c(21) = -99371.7834
        x_c(22) = 566981.7366
        x_c(23) = -152060.7994
        x_c(24) = 1.847414398E+06
        x_c(25) = -2867.434251
        x_c(26) = -536.394678
        x_c(27) = -40079.22796
        x_c(28) = 887.4932789
        x_c(29) = 280570.322
        x_c(30) = 43433.18091
        x_c(31) = -232690.6418
        x_c(32) = -8067.112947
        x_c(33) = -1.522951013E+06
        x_c(34) = -1.131727725E+06
        x_c(35) = 832016.6843
        x_c(36) = 3628.94723
        x_c(37) = -1191.556449
        x_c(38) = 294333.8659
        x_c(39) = -9178.400944
        x_c(40) = 159583.4112
        x_c(41) = 100749.9271
        x_c(42) = -2.51855454E+06
        x_c(43) = 232214.2096
        x_c(44) = -2.457997476E+06
        x_c(45) = -2.562941214E+06
        x_c(46) = 3.926497422E+06
        x_c(47) = 2.035073725E+06
        x_c(48) = 4.681170825E+06
        x_c(49) = 205.0573654
        x_c(50) = 138.6760948
        x_c(51) = -24.59966286
        x_c(52) = 124.3081836
        x_c(53) = -518.05444
        x_c(54) = -141.0661984
        x_c(55) = -1104.983704
        x_c(56) = -601.8109131
        x_c(57) = 13189.73271
        x_c(58) = 569.5506483
        x_c(59) = -240.6254769
        x_c(60) = 7256.540048
        x_c(61) = 897.8712701
        x_c(62) = 27569.67903
        x_c(63) = 7297.821246
        x_c(64) = -152020.7175
        x_c(65) = 5022.097356
        x_c(66) = 605.5423377
        x_c(67) = -14644.36721
        x_c(68) = 2696.308053
        x_c(69) = -294758.4725
        x_c(70) = -37149.32727
        x_c(71) = 298338.501
        x_c(72) = -216103.8805
        x_c(73) = 1.52635192E+06
        x_c(74) = -17403.72864
        x_c(75) = 404.9523676
        x_c(76) = -181327.9705
        x_c(77) = -3709.00416
        x_c(78) = 7678.140028
        x_c(79) = -19381.17452
        x_c(80) = 2.661002119E+06
        x_c(81) = 418679.9071
        x_c(82) = -385555.1563
        x_c(83) = -802524.5512
        x_c(84) = -5.66008876E+06
        x_c(85) = 15741.15644
        x_c(86) = -370.2231785
        x_c(87) = 469817.9841
        x_c(88) = -4778.727552
        x_c(89) = 1.016357975E+06
        x_c(90) = 1690.405786
        x_c(91) = -6.595220035E+06
        x_c(92) = 608412.0456
        x_c(93) = -3.955687429E+06
        x_c(94) = -2.433471704E+06
        x_c(95) = 1.447489692E+07
        x_c(96) = -1.677659885E+06
        x_c(97) = 1.082461481E+07
        x_c(98) = -8.396845336
        x_c(99) = 1.191773847
        x_c(100) = -38.49839994
        x_c(101) = 5.435526901
        x_c(102) = -76.28708932
        x_c(103) = 99.30724144
        x_c(104) = 1299.248652
        x_c(105) = -1194.012701
        x_c(106) = 4858.526773
        x_c(107) = 392.6444608
        x_c(108) = 177.4531896
        x_c(109) = -255.1435928
        x_c(110) = 123.3594365
        x_c(111) = -12307.47715
        x_c(112) = -14204.35262
        x_c(113) = 59061.8626
        x_c(114) = 1182.674323
        x_c(115) = -189.1329739
        x_c(116) = 9169.696936
        x_c(117) = 2829.655871
        x_c(118) = 1702.827696
        x_c(119) = -27639.94348
        x_c(120) = -956.7891439
        x_c(121) = 133433.2318
        x_c(122) = -140813.5421
        x_c(123) = -3662.196617
        x_c(124) = -180.7121888
        x_c(125) = -18738.92276
        x_c(126) = 230.471599
        x_c(127) = 237191.5769
        x_c(128) = 28236.9467
        x_c(129) = -629001.694
        x_c(130) = -207070.4916
        x_c(131) = -939796.2769
        x_c(132) = 220537.1904
        x_c(133) = 1.877444065E+06
        x_c(134) = 3976.888774
        x_c(135) = 64.55072964
        x_c(136) = -34584.60054
        x_c(137) = -1290.338863
        x_c(138) = -555829.653
        x_c(139) = 41806.16775
        x_c(140) = 996622.7325
        x_c(141) = -325686.9009
        x_c(142) = 1.839298781E+06
        x_c(143) = 636004.2094
        x_c(144) = -3.955359954E+06
        x_c(145) = 1.428537148E+06
        x_c(146) = -3.957352697E+06
        ' x_cover ends up in cover and gives czr, which getdt4 multiplies by 0.1 before using it
        ' in cx and bb.
        x_cover(0) = 4.73155077
        x_cover(1) = 0.8640798328
        x_cover(2) = 3.005455737
        x_cover(3) = -12.19891416
        x_cover(4) = 18.77078472
        x_cover(5) = 8.461184247
        x_cover(6) = -45.96095165
        x_cover(7) = 17.03184145
        x_cover(8) = -295.5121067
        x_cover(9) = 9.653863508
        x_cover(10) = -13.35300896
        x_cover(11) = 369.2814141
        x_cover(12) = 95.33937655
        x_cover(13) = 283.3071512
        x_cover(14) = 402.1506307
        x_cover(15) = -3118.350804
        x_cover(16) = -121.394398
        x_cover(17) = -40.16940263
        x_cover(18) = -57.64230244
        x_cover(19) = 112.4492065
        x_cover(20) = 3491.940939
        x_cover(21) = 674.2514716
        x_cover(22) = -2645.112969
        x_cover(23) = -3066.135455
        x_cover(24) = -9799.537157
        x_cover(25) = -150.1996655
        x_cover(26) = 20.11110393
        x_cover(27) = -3333.251258
        x_cover(28) = -203.2285995
        x_cover(29) = -7250.754353
        x_cover(30) = -230.3851332
        x_cover(31) = 37012.61826
        x_cover(32) = 4333.52921
        x_cover(33) = 48112.33724
        x_cover(34) = 4232.379172
        x_cover(35) = -66815.38211
        x_cover(36) = 461.7201014
        x_cover(37) = 45.1953654
        x_cover(38) = 5605.985146
        x_cover(39) = -315.7720288
        x_cover(40) = -150.596744
        x_cover(41) = 365.8589805
        x_cover(42) = -48120.85725
        x_cover(43) = 2538.359892
        x_cover(44) = -35545.73696
        x_cover(45) = 8927.675702
        x_cover(46) = 97193.08116
        x_cover(47) = -71607.50003
        x_cover(48) = 87788.439
        x_cover(49) = -0.3873208153
        x_cover(50) = 0.2862714958
        x_cover(51) = -1.929384723
        x_cover(52) = -15.860639
        x_cover(53) = 6.089325436
        x_cover(54) = 4.942875055
        x_cover(55) = 47.35717173
        x_cover(56) = -31.17424983
        x_cover(57) = -290.1619809
        x_cover(58) = 0.9403579273
        x_cover(59) = 9.691763246
        x_cover(60) = 316.9166185
        x_cover(61) = 60.75890504
        x_cover(62) = -65.46330828
        x_cover(63) = -413.2763365
        x_cover(64) = -27.92100876
        x_cover(65) = -199.3077473
        x_cover(66) = -18.52793893
        x_cover(67) = -553.9427199
        x_cover(68) = 96.96836081
        x_cover(69) = 6864.114281
        x_cover(70) = 505.553986
        x_cover(71) = 2755.694873
        x_cover(72) = 2680.011837
        x_cover(73) = -26520.8612
        x_cover(74) = -90.54328533
        x_cover(75) = -8.778891716
        x_cover(76) = -2796.035
        x_cover(77) = -41.38706858
        x_cover(78) = -2087.519947
        x_cover(79) = 826.228719
        x_cover(80) = 1823.161858
        x_cover(81) = -4385.361939
        x_cover(82) = 19597.68012
        x_cover(83) = 4887.365476
        x_cover(84) = 23920.96814
        x_cover(85) = 1238.302116
        x_cover(86) = 13.52092761
        x_cover(87) = 5871.064449
        x_cover(88) = -53.65241877
        x_cover(89) = -26590.91338
        x_cover(90) = 372.2830082
        x_cover(91) = -23595.70263
        x_cover(92) = -10942.45787
        x_cover(93) = 41822.64523
        x_cover(94) = 47812.89131
        x_cover(95) = -39578.73392
        x_cover(96) = -24528.46601
        x_cover(97) = -69784.18081
        x_cover(98) = 0.882266698
        x_cover(99) = -0.1350176498
        x_cover(100) = 0.5254114165
        x_cover(101) = -0.6269960643
        x_cover(102) = -7.166641405
        x_cover(103) = -2.829158175
        x_cover(104) = -15.44038241
        x_cover(105) = 19.28837631
        x_cover(106) = 12.24253418
        x_cover(107) = -2.565196524
        x_cover(108) = -5.279581799
        x_cover(109) = 34.4833215
        x_cover(110) = 5.456497593
        x_cover(111) = -199.6364149
        x_cover(112) = 131.383016
        x_cover(113) = -628.657185
        x_cover(114) = 113.1140041
        x_cover(115) = 9.383592547
        x_cover(116) = -328.9606998
        x_cover(117) = -32.46949241
        x_cover(118) = -990.2822265
        x_cover(119) = -135.1277343
        x_cover(120) = 1409.640184
        x_cover(121) = 502.9263949
        x_cover(122) = 4502.814374
        x_cover(123) = -2.257994975
        x_cover(124) = 4.955347203
        x_cover(125) = 50.6302042
        x_cover(126) = -12.65630918
        x_cover(127) = 2452.392217
        x_cover(128) = -178.3979842
        x_cover(129) = 1143.40484
        x_cover(130) = 1355.275322
        x_cover(131) = -15382.48371
        x_cover(132) = -2939.030861
        x_cover(133) = -2042.487589
        x_cover(134) = -681.6134613
        x_cover(135) = -8.094755468
        x_cover(136) = 1434.804686
        x_cover(137) = 0.2821993083
        x_cover(138) = 2160.259376
        x_cover(139) = 211.0537596
        x_cover(140) = -3853.471125
        x_cover(141) = 560.8326913
        x_cover(142) = 9510.641572
        x_cover(143) = -9888.834303
        x_cover(144) = 7526.141208
        x_cover(145) = 24271.53213
        x_cover(146) = -15179.87984
        ' x_temp is copied into Temp by remap with the same permutation as the other tables.
        x_temp(0) = 58.39344523
        x_temp(1) = -58.30794614
        x_temp(2) = 6.867517445
        x_temp(3) = -7.960740997
        x_temp(4) = -51.6410914
        x_temp(5) = -70.71986875
        x_temp(6) = -126.4032683
        x_temp(7) = 400.846729
        x_temp(8) = 740.1895015
        x_temp(9) = 130.2407728
        x_temp(10) = 12.26294917
        x_temp(11) = -148.9123485
        x_temp(12) = -50.37604746
        x_temp(13) = -7448.225322
        x_temp(14) = -451.1840684
        x_temp(15) = 5356.850639
        x_temp(16) = 518.3252136
        x_temp(17) = 256.2615821
        x_temp(18) = -61.59627973
        x_temp(19) = -2435.480267
        x_temp(20) = 5853.301509
        x_temp(21) = 5442.471693
        x_temp(22) = -4158.637354
        x_temp(23) = 22559.4481
        x_temp(24) = -125318.1409
        x_temp(25) = 12.55856543
        x_temp(26) = -47.63690028
        x_temp(27) = 5569.706069
        x_temp(28) = 519.0934899
        x_temp(29) = 22943.42518
        x_temp(30) = -1227.524157
        x_temp(31) = -87358.18152
        x_temp(32) = -11763.43802
        x_temp(33) = 164469.5618
        x_temp(34) = 56457.08564
        x_temp(35) = -12967.45839
        x_temp(36) = -3136.291094
        x_temp(37) = -234.021187
        x_temp(38) = -9003.557356
        x_temp(39) = 3139.2823
        x_temp(40) = -19940.25932
        x_temp(41) = -14282.38116
        x_temp(42) = 217984.724
        x_temp(43) = 2695.510908
        x_temp(44) = 7298.616076
        x_temp(45) = 158530.5462
        x_temp(46) = -173622.6714
        x_temp(47) = -395275.5133
        x_temp(48) = 225142.5996
        x_temp(49) = 21.11866157
        x_temp(50) = 15.94165201
        x_temp(51) = -0.8760882368
        x_temp(52) = 27.22887685
        x_temp(53) = 24.44916049
        x_temp(54) = -23.66723625
        x_temp(55) = -42.04546726
        x_temp(56) = 24.88111649
        x_temp(57) = -602.4130824
        x_temp(58) = 244.1284681
        x_temp(59) = 2.568815094
        x_temp(60) = 33.20666318
        x_temp(61) = -148.2520096
        x_temp(62) = -3465.42359
        x_temp(63) = 1359.107165
        x_temp(64) = -2674.192721
        x_temp(65) = -911.5734935
        x_temp(66) = 96.8246555
        x_temp(67) = -2216.135199
        x_temp(68) = -418.5529258
        x_temp(69) = 12895.92183
        x_temp(70) = 1939.581159
        x_temp(71) = -19457.95681
        x_temp(72) = 11695.4635
        x_temp(73) = -21768.04903
        x_temp(74) = -1603.256528
        x_temp(75) = -13.36805068
        x_temp(76) = -6570.361637
        x_temp(77) = 392.2650978
        x_temp(78) = 9061.795565
        x_temp(79) = -3621.170463
        x_temp(80) = 148897.5919
        x_temp(81) = 5882.84261
        x_temp(82) = -124697.8804
        x_temp(83) = 63067.02955
        x_temp(84) = -317181.0169
        x_temp(85) = 5174.672351
        x_temp(86) = -125.8550925
        x_temp(87) = 25657.60339
        x_temp(88) = 978.7639402
        x_temp(89) = -32943.25437
        x_temp(90) = -4998.9623
        x_temp(91) = -210031.6563
        x_temp(92) = -751.434439
        x_temp(93) = 276364.4302
        x_temp(94) = 2134.422102
        x_temp(95) = 374158.6193
        x_temp(96) = 166506.3866
        x_temp(97) = -368801.5744
        x_temp(98) = -10.10202738
        x_temp(99) = -10.38446544
        x_temp(100) = 0.6334838802
        x_temp(101) = -16.60838489
        x_temp(102) = -8.120514183
        x_temp(103) = 12.06228464
        x_temp(104) = 43.64433719
        x_temp(105) = -73.0335354
        x_temp(106) = 404.5879286
        x_temp(107) = -85.5296421
        x_temp(108) = 10.35531789
        x_temp(109) = -53.85425096
        x_temp(110) = 60.14236128
        x_temp(111) = 972.402586
        x_temp(112) = -1602.002002
        x_temp(113) = 4155.624213
        x_temp(114) = 248.748262
        x_temp(115) = -36.7138481
        x_temp(116) = -356.5819855
        x_temp(117) = 427.7765724
        x_temp(118) = -6532.30848
        x_temp(119) = -3063.119661
        x_temp(120) = 18487.30429
        x_temp(121) = 1067.477277
        x_temp(122) = 23465.01906
        x_temp(123) = 734.086536
        x_temp(124) = -29.64976363
        x_temp(125) = 4360.000806
        x_temp(126) = -84.35678469
        x_temp(127) = -2521.904215
        x_temp(128) = 4155.537492
        x_temp(129) = -97638.67895
        x_temp(130) = -14476.06044
        x_temp(131) = 29243.27115
        x_temp(132) = -37896.36192
        x_temp(133) = 250070.5895
        x_temp(134) = -1699.820508
        x_temp(135) = 20.00581433
        x_temp(136) = -6083.870808
        x_temp(137) = -526.0660922
        x_temp(138) = 25645.09736
        x_temp(139) = 6208.970102
        x_temp(140) = 98179.08194
        x_temp(141) = -17520.98016
        x_temp(142) = -185465.9768
        x_temp(143) = -5230.339687
        x_temp(144) = -291044.057
        x_temp(145) = 17116.18197
        x_temp(146) = 105659.7991
        ' x_wet ends up in wet and gives cz, clamped at zero, which drives Sp and dcc.
        x_wet(0) = 2.857547183
        x_wet(1) = -4.266772397
        x_wet(2) = 5.965657441
        x_wet(3) = -13.62604791
        x_wet(4) = -4.508252777
        x_wet(5) = -2.349481844
        x_wet(6) = -65.87088203
        x_wet(7) = 43.23725941
        x_wet(8) = -142.6555642
        x_wet(9) = -1.11748891
        x_wet(10) = -23.37833194
        x_wet(11) = -214.9587909
        x_wet(12) = 65.45576095
        x_wet(13) = -357.5015703
        x_wet(14) = 719.9608101
        x_wet(15) = 472.945868
        x_wet(16) = 107.9695543
        x_wet(17) = -12.64320054
        x_wet(18) = 1889.300604
        x_wet(19) = -149.542422
        x_wet(20) = 2642.761064
        x_wet(21) = 897.2665812
        x_wet(22) = -17564.82177
        x_wet(23) = 2986.925874
        x_wet(24) = -11822.92522
        x_wet(25) = 83.60057967
        x_wet(26) = 38.19522743
        x_wet(27) = 1051.141675
        x_wet(28) = -123.7317934
        x_wet(29) = 5780.143487
        x_wet(30) = -1344.424947
        x_wet(31) = 17154.79444
        x_wet(32) = 1298.602339
        x_wet(33) = -81807.7397
        x_wet(34) = 27650.64409
        x_wet(35) = -50862.78109
        x_wet(36) = -498.1772696
        x_wet(37) = 36.59534239
        x_wet(38) = -8047.68929
        x_wet(39) = 72.18840745
        x_wet(40) = -25820.45589
        x_wet(41) = -1259.920306
        x_wet(42) = 30357.93834
        x_wet(43) = -2294.110813
        x_wet(44) = 224332.3535
        x_wet(45) = 7165.766043
        x_wet(46) = -15806.47008
        x_wet(47) = 134207.4634
        x_wet(48) = -326177.517
        x_wet(49) = 1.31969439
        x_wet(50) = 7.600897864
        x_wet(51) = -4.219067123
        x_wet(52) = 31.44013861
        x_wet(53) = -14.85117832
        x_wet(54) = -13.69410556
        x_wet(55) = 85.50420985
        x_wet(56) = -37.49162771
        x_wet(57) = 262.3896603
        x_wet(58) = -116.3505217
        x_wet(59) = 29.8693339
        x_wet(60) = -907.8449739
        x_wet(61) = -228.4870249
        x_wet(62) = -96.3444116
        x_wet(63) = -140.6652119
        x_wet(64) = 5143.347806
        x_wet(65) = 265.8692267
        x_wet(66) = 54.73739449
        x_wet(67) = 132.461384
        x_wet(68) = -65.17496877
        x_wet(69) = -2216.203978
        x_wet(70) = -391.839316
        x_wet(71) = -8075.820743
        x_wet(72) = 2321.32715
        x_wet(73) = -3943.849458
        x_wet(74) = 528.7856039
        x_wet(75) = -44.76464783
        x_wet(76) = 5012.040117
        x_wet(77) = 367.4957445
        x_wet(78) = -1016.357817
        x_wet(79) = -242.8542359
        x_wet(80) = -22365.01311
        x_wet(81) = -6418.050979
        x_wet(82) = 15349.63691
        x_wet(83) = 17401.17145
        x_wet(84) = 13512.54423
        x_wet(85) = -1383.346484
        x_wet(86) = -68.1052613
        x_wet(87) = -3819.395884
        x_wet(88) = 277.1343961
        x_wet(89) = 18160.54888
        x_wet(90) = -545.1031456
        x_wet(91) = 47189.62738
        x_wet(92) = -2105.656858
        x_wet(93) = -51313.85526
        x_wet(94) = 19245.27385
        x_wet(95) = -59454.06429
        x_wet(96) = -64931.28024
        x_wet(97) = 92058.61468
        x_wet(98) = 0.09534578937
        x_wet(99) = -5.1148772
        x_wet(100) = 3.131339224
        x_wet(101) = -25.00907055
        x_wet(102) = 11.04375586
        x_wet(103) = 2.600400517
        x_wet(104) = -29.25556762
        x_wet(105) = 35.07993728
        x_wet(106) = -134.9619647
        x_wet(107) = 114.2878652
        x_wet(108) = -14.04188308
        x_wet(109) = 481.5969294
        x_wet(110) = 148.1878686
        x_wet(111) = -244.557005
        x_wet(112) = -352.6174502
        x_wet(113) = -1494.937918
        x_wet(114) = -375.3000202
        x_wet(115) = -16.81809016
        x_wet(116) = -779.4607012
        x_wet(117) = 32.75419576
        x_wet(118) = 1579.093564
        x_wet(119) = 16.25970066
        x_wet(120) = 8439.28907
        x_wet(121) = -1560.558814
        x_wet(122) = -1256.334578
        x_wet(123) = -452.7112338
        x_wet(124) = 12.0329238
        x_wet(125) = -1817.671178
        x_wet(126) = -181.7199571
        x_wet(127) = -5869.188772
        x_wet(128) = 1133.482423
        x_wet(129) = -3999.025382
        x_wet(130) = -1714.90397
        x_wet(131) = 61330.50693
        x_wet(132) = -8632.542475
        x_wet(133) = 23831.88304
        x_wet(134) = 1628.501853
        x_wet(135) = 17.53128714
        x_wet(136) = 4551.047537
        x_wet(137) = -132.190512
        x_wet(138) = 10567.91025
        x_wet(139) = 1010.95701
        x_wet(140) = -17714.02785
        x_wet(141) = -1992.683877
        x_wet(142) = -125666.983
        x_wet(143) = 3499.810189
        x_wet(144) = -6722.808455
        x_wet(145) = -52281.96293
        ' Last entry written; index 147 of each raw table keeps its default of zero.
        x_wet(146) = 114460.6546
    End Sub
End Module
