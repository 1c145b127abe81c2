''' <summary>
''' Longitudes here are positive west: GPPCLC and GPPCTM give a smaller easting for a larger LamRad,
''' and UTMConst puts 105° in zone 13. Each conversion routine writes GRS 80 defaults into the
''' shared dbla, e2 and ep2 when they are zero, so one call changes them for later callers.
''' </summary>
Module modZoneProj
    Private Const R As Double = 6367449.14577 '  Average radius of the earth
    Private Const F0 As Double = 0.006686920927 'Average ellipticity of the ellipsoids
    ''' <summary>
    ''' R and the U and V series are fixed numbers, so the transverse Mercator meridional arc and
    ''' footpoint latitude do not follow a change to e2 or dbla, while the radius N in those
    ''' routines does.
    ''' </summary>
    Private Const Uo As Double = -0.005048250776, U2 As Double = 0.000021259204, U4 As Double = -0.000000111423
    Private Const U6 As Double = 0.00000000062600
    Private Const Vo As Double = 0.005022893948, V2 As Double = 0.000029370625, V4 As Double = 0.000000235059
    Private Const V6 As Double = 0.000000002181
    'Ellipsoid scale factors, conformal
    Public Function Qx(ByRef sinBx As Double) As Double
        'Direct Call for Qx
        Dim e As Double = Math.Sqrt(e2)
        ' Isometric latitude ½[ln((1+s)/(1−s)) − e·ln((1+e·s)/(1−e·s))], with s = sin latitude and
        ' e = √e2. At s = ±1 the first logarithm is infinite. No default is set here, and with e2
        ' = 0 this is the spherical form.
        Qx = (Math.Log((1.0# + sinBx) / (1.0# - sinBx)) - e * Math.Log((1.0# + e * sinBx) / (1.0# - e * sinBx))) / 2.0#
    End Function
    Public Function Wx(ByRef sinB As Double) As Double
        'Direct Call for Wx
        Wx = Math.Sqrt(1.0# - e2 * sinB ^ 2)
    End Function
    ''' <summary>
    ''' Elevation factor ef = R/(R+h), with R the radius of curvature at 45° azimuth and h the
    ''' ellipsoid height; cf is ef times the grid scale factor df. Example: h = 300 m and R ≈
    ''' 6,380,000 m give ef ≈ 0.999953.
    ''' </summary>
    Public Sub x_combined_factor(ByRef PhiRad As Double, ByRef Ellip_ht As Double, ByRef ef As Double, ByRef df As Double, ByRef cf As Double)
        If e2 = 0.0# Then e2 = 0.00669438002290342 'Set default e-squared (GRS 80 Ellipsoid)
        If dbla = 0 Then dbla = 6378137.0#                 'Set default major axis If not set.
        On Error GoTo Err_Handler 'Call x_combined_factor.
        Dim B, srrn, w2, Rmsg As Double
        Dim SN1, SN2 As Double
        Dim Sin_Az, Cos_Az, Sin_B As Double
        Sin_B = Math.Sin(PhiRad) 'Sine latitude of point
        w2 = 1.0# - e2 * (Sin_B * Sin_B) 'denominator factor for Radius of Curvature
        srrn = Math.Sqrt(w2) 'Denominator factor for Radius of Curvature
        'Radius of Curvature in the Prime Vertical:
        SN1 = dbla / srrn
        'Radius of Curvature in the Meridian
        SN2 = dbla * (1.0# - e2) / (srrn * srrn * srrn)
        ' At 45° sin² and cos² are both ½, so Rmsg is 2·SN1·SN2/(SN1 + SN2), the harmonic mean of
        ' the two principal radii.
        B = 45.0# / (180.0# / Math.PI) 'Azimuth of 45 degrees in radians
        Sin_Az = Math.Sin(B)
        Cos_Az = Math.Cos(B)
        'Radius of curvature for the azimuth
        Rmsg = SN1 * SN2 / (SN2 * (Sin_Az * Sin_Az) + SN1 * (Cos_Az * Cos_Az))
        ' Same as R/(R+h); a negative height gives a factor above 1.
        ef = 1.0# - Ellip_ht / (Rmsg + Ellip_ht)
        cf = ef * df
        Exit Sub
Err_Handler: 'Process error for x_combined_factor.
        MsgBox(Err.Description, vbCritical)
    End Sub
    ''' <summary>
    ''' Lambert conformal forward. ZRec is a fixed-width record: zone number at column 7, central
    ''' meridian at 12, easting offset at 19, northing offset at 32, standard parallels at 45 and
    ''' 51, a further latitude at 57, and type "LC" at 225. Any other type returns with the outputs
    ''' untouched.
    ''' </summary>
    Public Sub GPPCLC(ByRef ZRec As String, ByRef PhiRad As Double, ByRef LamRad As Double, ByRef North As Double, ByRef East As Double, ByRef ThetaRad As Double, ByRef Kp As Double)
        If dbla = 0 Then dbla = 6378137.0#                 'Set default major axis If not set.
        If e2 = 0.0# Then                        'Set default e-squared (GRS 80 Ellipsoid)
            e2 = 0.00669438002290342
        End If
        If ep2 = 0.0# Then
            ep2 = 0.00673949677548162 'Set default eprime-squared
        End If
        If Mid(ZRec, 225, 2) <> "LC" Then Exit Sub
        ' Zone constants are kept in Static variables and rebuilt only when the zone number
        ' changes, so a change to e2 or dbla alone does not rebuild them. GPPCLC and PCGPLC each
        ' keep their own copy.
        Static ZoneKy As Short
        Static srlam, sFE, sFN, QPt, ReRad, RAkRad As Double
        Dim Phi1Rad, Phi2Rad, AkRad, TnRad As Double
        Dim Q, Q2, QAk, W1, W2, QAk1, R0Rad As Double
        Dim RX, ey, ERF, EX, srrn As Double
        If ZoneKy <> Val(Mid(ZRec, 7, 4)) Then
            ZoneKy = Val(Mid(ZRec, 7, 4))
            srlam = DMSToRad(Mid(ZRec, 12, 6))
            sFE = Val(Mid(ZRec, 19, 12))
            sFN = Val(Mid(ZRec, 32, 12))
            Phi1Rad = DMSToRad(Mid(ZRec, 45, 5))
            Phi2Rad = DMSToRad(Mid(ZRec, 51, 5))
            AkRad = DMSToRad(Mid(ZRec, 57, 5))
            ' A zero latitude in any of the three fields returns before the constants are built,
            ' leaving the outputs unchanged.
            If Phi1Rad = 0.0# Or Phi2Rad = 0.0# Or AkRad = 0.0# Then ZoneKy = 0 : Exit Sub
            Q = Qx(Math.Sin(Phi1Rad))
            Q2 = Qx(Math.Sin(Phi2Rad))
            QAk = Qx(Math.Sin(AkRad))
            W1 = Math.Sqrt(1.0# - e2 * Math.Pow(Math.Sin(Phi1Rad), 2.0#))
            W2 = Math.Sqrt(1.0# - e2 * Math.Pow(Math.Sin(Phi2Rad), 2.0#))
            ' Cone constant n = ln(W2·cosφ1 / (W1·cosφ2)) / (Q2 − Q1).
            QPt = Math.Log(W2 * Math.Cos(Phi1Rad) / (W1 * Math.Cos(Phi2Rad))) / (Q2 - Q)
            ' Mapping radius at the equator, K = a·cosφ1·e^(n·Q1) / (W1·n).
            ReRad = dbla * Math.Cos(Phi1Rad) * Math.Exp(Q * QPt) / (W1 * QPt)
            ' Mapping radius at the column-57 latitude, which therefore sits at northing sFN on
            ' the central meridian.
            RAkRad = ReRad / Math.Exp(QAk * QPt)
            QAk1 = Qx(QPt)
            R0Rad = ReRad / Math.Exp(QAk1 * QPt)
            TnRad = Math.Asin(QPt)
        End If
        ey = Math.Sqrt(e2)        ' sqrt of e^2 for Conformal Lat computation.
        EX = Math.Sin(PhiRad)
        ERF = Math.Cos(PhiRad)
        ' With west-positive longitudes, a point east of the central meridian gets a positive
        ' convergence.
        ThetaRad = (srlam - LamRad) * QPt
        'Conformal latitude function
        Q = (Math.Log((1.0# + EX) / (1.0# - EX)) - (ey * Math.Log((1.0# + ey * EX) / (1.0# - ey * EX)))) / 2.0#
        RX = ReRad / Math.Exp(QPt * Q)
        North = sFN + RAkRad - RX * Math.Cos(ThetaRad)
        East = sFE + RX * Math.Sin(ThetaRad)
        srrn = Math.Sqrt(1.0# - e2 * Math.Pow(EX, 2.0#))
        ' Scale k = W·n·ρ / (a·cosφ), equal to 1 on both standard parallels.
        Kp = srrn * QPt * RX / (dbla * ERF)
    End Sub
    Public Sub PCGPLC(ByRef ZRec As String, ByRef PhiRad As Double, ByRef LamRad As Double, ByRef North As Double, ByRef East As Double, ByRef ThetaRad As Double, ByRef Kp As Double)
        If dbla = 0 Then dbla = 6378137.0#                 'Set default major axis If not set.
        If e2 = 0.0# Then                        'Set default e-squared (GRS 80 Ellipsoid)
            e2 = 0.00669438002290342
        End If
        If ep2 = 0.0# Then
            ep2 = 0.00673949677548162 'Set default eprime-squared
        End If
        If Mid(ZRec, 225, 2) <> "LC" Then Exit Sub
        Static ZoneKy1 As Short
        Static srlam, sFE1, sFN, Phi1Rad, Phi2Rad, AkRad, Qxy, ReRad, RAkRad As Double
        Dim Q_Lam1, Q_Lam2, Q_LamK, emQx, emQy As Double
        Dim DeltaLamRad, Delta, Epsilon, emQxy, eQxy As Double
        Dim sn, Qxy1 As Double
        Dim X As Short
        If ZoneKy1 <> Val(Mid(ZRec, 7, 4)) Then
            ZoneKy1 = Val(Mid(ZRec, 7, 4))
            srlam = DMSToRad(Mid(ZRec, 12, 6))
            sFE1 = Val(Mid(ZRec, 19, 12))
            sFN = Val(Mid(ZRec, 32, 12))
            Phi1Rad = DMSToRad(Mid(ZRec, 45, 5))
            Phi2Rad = DMSToRad(Mid(ZRec, 51, 5))
            AkRad = DMSToRad(Mid(ZRec, 57, 5))
            Q_Lam1 = Qx(Math.Sin(Phi1Rad))
            Q_Lam2 = Qx(Math.Sin(Phi2Rad))
            Q_LamK = Qx(Math.Sin(AkRad))
            emQy = Math.Sqrt(1.0# - e2 * Math.Pow(Math.Sin(Phi1Rad), 2.0#))
            emQx = Math.Sqrt(1.0# - e2 * Math.Pow(Math.Sin(Phi2Rad), 2.0#))
            Qxy = Math.Log(emQx * Math.Cos(Phi1Rad) / (emQy * Math.Cos(Phi2Rad))) / (Q_Lam2 - Q_Lam1)
            ReRad = dbla * Math.Cos(Phi1Rad) * Math.Exp(Q_Lam1 * Qxy) / (emQy * Qxy)
            RAkRad = ReRad / Math.Exp(Q_LamK * Qxy)
        End If
        DeltaLamRad = RAkRad - North + sFN
        Delta = East - sFE1
        ThetaRad = Math.Atan(Delta / DeltaLamRad)
        LamRad = srlam - ThetaRad / Qxy
        'Solve for conformal latitude
        Epsilon = Math.Sqrt(DeltaLamRad ^ 2 + Delta ^ 2)
        ' Isometric latitude from the point's radius: Q = ln(K/ρ)/n.
        Qxy1 = Math.Log(ReRad / Epsilon) / Qxy
        sn = Math.Sqrt(e2)
        'Set first approximation
        emQxy = (Math.Exp(2.0# * Qxy1) - 1.0#) / (Math.Exp(2.0# * Qxy1) + 1.0#)
        ' A fixed three Newton steps on sin φ, with no convergence test.
        For X = 1 To 3
            eQxy = Math.Log((1.0# + emQxy) / (1.0# - emQxy)) - sn * Math.Log((1.0# + sn * emQxy) / (1.0# - sn * emQxy))
            eQxy = (eQxy / 2.0#) - Qxy1 ' Calculate difference between test and real value
            Delta = 1.0# / (1.0# - emQxy ^ 2) - e2 / (1.0# - sn * emQxy ^ 2) ' Calculate slope
            emQxy = emQxy - eQxy / Delta ' Adjust starting position
        Next X
        'Solve for latitude
        PhiRad = Math.Asin(emQxy)
        Kp = Math.Sqrt(1.0# - e2 * emQxy ^ 2) * (Epsilon * Qxy) / (dbla * Math.Cos(PhiRad))
    End Sub
    ''' <summary>
    ''' Transverse Mercator forward, also for "UT" records from UTMConst. The central meridian is
    ''' read as degrees at column 101 and minutes at 105. Column 19 holds s with k0 = (s − 1)/s.
    ''' Columns 32 and 46 shift the northing, and column 60 is added to the easting.
    ''' </summary>
    Public Sub GPPCTM(ByRef ZRec As String, ByRef PhiRad As Double, ByRef LamRad As Double, ByRef North As Double, ByRef East As Double, ByRef ThetaRad As Double, ByRef Kp As Double)
        If dbla = 0 Then dbla = 6378137.0#                 'Set default major axis If not set.
        If e2 = 0.0# Then                        'Set default e-squared (GRS 80 Ellipsoid)
            e2 = 0.00669438002290342
        End If
        If ep2 = 0.0# Then
            ep2 = 0.00673949677548162 'Set default eprime-squared
        End If
        If Mid(ZRec, 225, 2) <> "TM" And Mid(ZRec, 225, 2) <> "UT" Then Exit Sub
        Dim sFE, sFN, sk0, srlam, PhiRad2, M, D2, eta, aA, B, t2, N As Double
        Dim Phim, Phim2 As Double
        Dim Lam2, LamBRad, Z As Double
        srlam = (CDbl(Val(Mid(ZRec, 101, 3))) + CDbl(Val(Mid(ZRec, 105, 2))) / 60.0) / 57.29577951308232 'Set Datum Longitude
        sk0 = Val(Mid(ZRec, 19, 12))
        ' Example: UTMConst writes 2500, giving 2499/2500 = 0.9996.
        sk0 = (sk0 - 1.0#) / sk0 'Calculate scale factor from enlargement.
        sFE = Val(Mid(ZRec, 32, 13))
        sFN = Val(Mid(ZRec, 46, 13))
        LamBRad = Val(Mid(ZRec, 60, 12))
        Phim = ep2 * Math.Pow(Math.Cos(PhiRad), 2.0#)
        Phim2 = Math.Tan(PhiRad)
        ' Lam2 = Δλ·cosφ drives every series below. A point west of the central meridian gives
        ' Lam2 > 0 and, through B = −N, an easting below the column-60 value.
        Lam2 = (LamRad - srlam) * Math.Cos(PhiRad)
        PhiRad2 = (Uo + U2 * Math.Pow(Math.Cos(PhiRad), 2.0#) + U4 * Math.Pow(Math.Cos(PhiRad), 4.0#) + U6 * Math.Pow(Math.Cos(PhiRad), 6.0#))
        ' Arc/R = φ + sinφ·cosφ·(Uo + U2cos²φ + U4cos⁴φ + U6cos⁶φ).
        PhiRad2 = PhiRad + ((Math.Sin(PhiRad) * Math.Cos(PhiRad)) * PhiRad2) 'Meridional Arc from Equator
        M = sk0 * PhiRad2 * R
        N = (sk0 * dbla) / Math.Sqrt(1.0# - (e2 * (Math.Sin(PhiRad)) ^ 2))
        D2 = N * Phim2 / 2.0#
        eta = (5.0# - (Phim2 ^ 2) + Phim * (9.0# + 4.0# * Phim)) / 12.0#
        aA = (61.0# - 58.0# * (Phim2 ^ 2) + (Phim2 ^ 4) + Phim * (270.0# - 330.0# * (Phim2 ^ 2))) / 360.0#
        North = 1.0# + (Lam2 ^ 2) * (eta + aA * (Lam2 ^ 2))
        North = M - sFN + sFE + (D2 * Lam2 ^ 2 * North)
        B = -1.0# * N
        t2 = (1.0# - (Phim2 ^ 2) + Phim) / 6.0#
        eta = (5.0# - 18.0# * (Phim2 ^ 2) + (Phim2 ^ 4) + Phim * (14.0# - 58.0# * (Phim2 ^ 2))) / 120.0#
        aA = (61.0# - 479.0# * (Phim2 ^ 2) + 179.0# * (Phim2 ^ 4) - (Phim2 ^ 6)) / 5040.0#
        East = t2 + (Lam2 ^ 2) * (eta + aA * (Lam2 ^ 2)) 'Easting
        East = LamBRad + (B * Lam2) * (1.0# + (Lam2 ^ 2) * East)
        Z = -1.0# * Phim2
        t2 = (1.0# + 3.0# * Phim + 2.0# * Phim * Phim) / 3.0#
        eta = (2.0# - (Phim2 ^ 2)) / 15.0#
        ThetaRad = t2 + eta * Lam2 ^ 2 'Convergence
        ThetaRad = Z * Lam2 * (1.0# + (Lam2 ^ 2) * ThetaRad)
        aA = (1.0# + Phim) / 2.0#
        B = (5.0# - 4.0# * (Phim2 ^ 2) + Phim * (9.0# - 24.0# * (Phim2 ^ 2))) / 12.0#
        Kp = 1.0# + B * (Lam2 ^ 2) 'Scale Factor
        ' On the central meridian Lam2 = 0, so Kp equals k0.
        Kp = sk0 * (1.0# + aA * (Lam2 ^ 2) * Kp)
    End Sub
    ''' <summary>
    ''' Keeps the first line of Zones.txt whose first four characters equal ZoneTx or whose columns
    ''' 7–10 equal Zone. When no line matches, ZRec is left as passed in.
    ''' </summary>
    Public Sub GetZonePar(ByRef ZoneTx As String, ByRef Zone As String, ByRef ZRec As String)
        'Direct Call for Get Zone Parameters
        Dim s As String
        Dim ZoneFile As Short
        ZoneTx = UCase(Fmt3(ZoneTx, 4)) 'Set Zone Designator or Number
        ZoneFile = FreeFile()
        FileOpen(ZoneFile, SupportFilePath & "Zones.txt", OpenMode.Input)
        Do While Not EOF(ZoneFile)
            s = LineInput(ZoneFile)
            If Left(s, 4) = ZoneTx Or Mid(s, 7, 4) = Zone Then      'Compare with record values
                ZRec = s                            'Set Zone Recordstring
                If Trim(ZoneTx) = "" Then ZoneTx = Left(s, 4) 'Use ZoneTx if given, else override it.
                Exit Do
            End If
        Loop
        FileClose(ZoneFile)
    End Sub
    ''' <summary>
    ''' Oblique Mercator forward for "OM" records: AB, BB, Scale_Factor, phi_c, AlphaRad and
    ''' lambda_o from columns 19, 34, 49, 63, 79 and 94, the longitude origin in degrees from 109,
    ''' offsets from 123 and 137, and eObliquity in radians from 150.
    ''' </summary>
    Public Sub GPPCOM(ByRef ZRec As String, ByRef PhiRad As Double, ByRef LamRad As Double, ByRef North As Double, ByRef East As Double, ByRef ThetaRad As Double, ByRef k As Double)
        If dbla = 0 Then dbla = 6378137.0#                 'Set default major axis If not set.
        If e2 = 0.0# Then                        'Set default e-squared (GRS 80 Ellipsoid)
            e2 = 0.00669438002290342
        End If
        If ep2 = 0.0# Then
            ep2 = 0.00673949677548162 'Set default eprime-squared
        End If
        If Mid(ZRec, 225, 2) <> "OM" Then Exit Sub
        Dim B, LamRadO As Double
        Dim AB, BB, Scale_Factor, lambda_o, phi_c, AlphaRad As Double
        Dim Easting, Northing, eObliquity As Double
        Dim t2, p2, p3, L23, L24, L25 As Double
        'Call Cartographic
        AB = Val(Mid(ZRec, 19, 14))
        BB = Val(Mid(ZRec, 34, 14))
        Scale_Factor = Val(Mid(ZRec, 49, 13))
        phi_c = Val(Mid(ZRec, 63, 15))
        AlphaRad = Val(Mid(ZRec, 79, 14))
        lambda_o = Val(Mid(ZRec, 94, 14))
        Northing = Val(Mid(ZRec, 123, 13))
        Easting = Val(Mid(ZRec, 137, 12))
        eObliquity = Val(Mid(ZRec, 150, 18))
        ' The longitude origin is read in degrees from column 109, as PCGPOM does.
        LamRadO = DegToRad(Val(Mid(ZRec, 109, 13)))      'Set longitude origin
        B = Math.Sqrt(e2)              'first eccentricity
        L25 = (LamRad - LamRadO) * AB
        ' The same isometric latitude Qx returns for sin φ.
        L24 = (Math.Log((1.0# + Math.Sin(PhiRad)) / (1.0# - Math.Sin(PhiRad))) - (B * Math.Log((1.0# + B * Math.Sin(PhiRad)) / (1.0# - B * Math.Sin(PhiRad))))) / 2.0#
        t2 = Math.Sinh(AB * L24 + BB)
        p2 = Math.Cosh(AB * L24 + BB)
        p3 = Scale_Factor * Math.Atan((t2 * AlphaRad - phi_c * Math.Sin(L25)) / Math.Cos(L25))
        L23 = Scale_Factor * Math.Log((p2 - phi_c * t2 - AlphaRad * Math.Sin(L25)) / (p2 + phi_c * t2 + AlphaRad * Math.Sin(L25))) / 2.0#
        ' Rotates (p3, L23) by eObliquity into grid axes; PCGPOM applies the reverse rotation.
        North = p3 * Math.Cos(eObliquity) - L23 * Math.Sin(eObliquity) + Northing
        East = p3 * Math.Sin(eObliquity) + L23 * Math.Cos(eObliquity) + Easting
        ThetaRad = Math.Atan((phi_c - t2 * AlphaRad * Math.Sin(L25)) / (p2 * AlphaRad * Math.Cos(L25))) - eObliquity
        k = lambda_o * Math.Sqrt(1.0# - e2 * (Math.Sin(PhiRad)) ^ 2) * Math.Cos(p3 / Scale_Factor) / (Math.Cos(PhiRad) * Math.Cos(L25))
    End Sub
    ''' <summary>
    ''' UTMZone = 0 asks for the zone to be derived from LamRad; a nonzero zone only sets the
    ''' central meridian. Example: 105 gives Int(81/6) = 13 and meridian 183 − 78 = 105; 270 gives
    ''' Int(276/6) = 46 and 543 − 276 = 267.
    ''' </summary>
    Public Sub UTMConst(ByRef ZRec As String, ByRef LamRad As Double, ByRef UTMZone As Short)
        Dim LamDeg As Double
        Dim UTMCM As Short
        LamDeg = RadToDeg(LamRad) 'Convert longitude to degrees
        If UTMZone = 0 Then      'Calc UTMZone & its Central Meridian.
            If LamDeg < 180.0# Then
                UTMZone = Int((186.0# - LamDeg) / 6.0#)
                UTMCM = 183 - 6 * UTMZone
            Else
                UTMZone = Int((546.0# - LamDeg) / 6.0#)
                UTMCM = 543 - 6 * UTMZone
            End If
        Else
            If LamDeg < 180.0# Then
                UTMCM = 183 - 6 * UTMZone
            Else
                UTMCM = 543 - 6 * UTMZone
            End If
        End If
        ' The TM routines read this by column: 2500 ends at column 30, zeros sit under 32 and 46,
        ' 500000 under 60, meridian degrees at 101 and minutes at 105, and "UT" at 225. Changing
        ' any Space count shifts them.
        ZRec = "UTM" & Space(5) & Fmt(UTMZone, "00") & " " & UTMCM.ToString("000") & ":00" & Space(4) & "2500.0000" & Space(8) & "0.0000" &
        Space(8) & "0.0000  500000.0000" & Space(21) & "00:00   " & UTMCM.ToString("000") & ":00" & Space(118) & "UT"
    End Sub
    Public Sub PCGPTM(ByRef ZRec As String, ByRef PhiRad As Double, ByRef LamRad As Double, ByRef North As Double, ByRef East As Double, ByRef ThetaRad As Double, ByRef k As Double)
        If dbla = 0 Then dbla = 6378137.0#                 'Set default major axis If not set.
        If e2 = 0.0# Then                        'Set default e-squared (GRS 80 Ellipsoid)
            e2 = 0.00669438002290342
        End If
        'Call PCGPTM
        If ep2 = 0.0# Then ep2 = Math.Pow(Math.Sqrt(e2) / Math.Sqrt(1 - e2), 2) 'Set default eprime-squared
        If Mid(ZRec, 225, 2) <> "TM" And Mid(ZRec, 225, 2) <> "UT" Then Exit Sub
        Dim sFE, sFN, sk0, LamCRad, PhiRad2, PhiF, N, Pf, E_E, eta, aA, B As Double
        Dim D1, D2, D3, D4, D5, D6, D7 As Double
        Dim Phim, Phim2, Tphim As Double
        Dim LamBRad As Double
        LamCRad = (CDbl(Val(Mid(ZRec, 101, 3))) + CDbl(Val(Mid(ZRec, 105, 2))) / 60.0) / 57.29577951308232 'Set Datum Longitude
        sk0 = Val(Mid(ZRec, 19, 12))
        sk0 = (sk0 - 1.0#) / sk0
        sFE = Val(Mid(ZRec, 32, 13))
        sFN = Val(Mid(ZRec, 46, 13))
        LamBRad = Val(Mid(ZRec, 60, 12))
        'Easting (used to calculate departure from Central Meridian)
        E_E = East - LamBRad
        'Northing
        PhiRad2 = (North - sFE + sFN) / (sk0 * R) 'Calc Meridional Arc from Eq.
        Phim = Math.Sin(PhiRad2)
        Phim2 = Math.Cos(PhiRad2)
        PhiF = V2 + Math.Pow(Phim2, 2.0#) * (V4 + V6 * Math.Pow(Phim2, 2.0#))
        PhiF = PhiRad2 + Phim * Phim2 * (Vo + Math.Pow(Phim2, 2.0#) * PhiF) 'Footpoint latitude
        Phim = Math.Sin(PhiF)
        Phim2 = Math.Cos(PhiF)
        Tphim = Phim / Phim2 'tan of footpoint latitude
        N = (sk0 * dbla) / Math.Sqrt(1.0# - (e2 * Math.Pow(Phim, 2.0#))) 'radius of curvature in the prime vertical
        ' The latitude, longitude, convergence and scale series are all in powers of B.
        B = E_E / N
        Pf = ep2 * Math.Pow(Phim2, 2.0#) '(e' cos(phi))^2
        D2 = (-1.0#) * Tphim * (1.0# + Pf) / 2.0# 'D2 is the second term of the latitude solution
        D4 = (-1.0#) * (5.0# + 3.0# * Math.Pow(Tphim, 2.0#) + Pf * (1.0# - 9.0# * Math.Pow(Tphim, 2.0#)) - 4.0# * Pf * Pf) / 12.0# 'D4 is the fourth term of the latitude solution
        D6 = (61.0# + 90.0# * Math.Pow(Tphim, 2.0#) + 45.0# * Math.Pow(Tphim, 4.0#) + Pf * (46.0# - 252.0# * Math.Pow(Tphim, 2.0#) - 90.0# * Math.Pow(Tphim, 4.0#))) / 360.0# 'D6 is the sixth term of the latitude solution
        PhiRad = 1.0# + Math.Pow(B, 2.0#) * (D4 + D6 * Math.Pow(B, 2.0#))
        PhiRad = PhiF + D2 * Math.Pow(B, 2.0#) * PhiRad 'Find Latitude
        D3 = (-1.0#) * (1.0# + 2.0# * Math.Pow(Tphim, 2.0#) + Pf) / 6.0# ' calculations for Longitude
        D5 = (5.0# + 28.0# * Math.Pow(Tphim, 2.0#) + 24.0# * Math.Pow(Tphim, 4.0#) + Pf * (6.0# + 8.0# * Math.Pow(Tphim, 2.0#))) / 120.0#
        D7 = (-1.0#) * (61.0# + 662.0# * Math.Pow(Tphim, 2.0#) + 1320.0# * Math.Pow(Tphim, 4.0#) + 720.0# * Math.Pow(Tphim, 6.0#)) / 5040.0#
        LamBRad = D3 + Math.Pow(B, 2.0#) * (D5 + D7 * Math.Pow(B, 2.0#))
        LamBRad = B * (1.0# + Math.Pow(B, 2.0#) * LamBRad)
        ' Subtracted because longitudes are positive west.
        LamRad = LamCRad - LamBRad / Phim2  'Find Longitude
        D1 = Tphim
        D3 = (-1.0#) * (1.0# + Math.Pow(Tphim, 2.0#) - Pf - 2.0# * Math.Pow(Pf, 2.0#)) / 3.0# 'calculations for Theta (Convergence Angle)
        D5 = (2.0# + 5.0# * Math.Pow(Tphim, 2.0#) + 3.0# * Math.Pow(Tphim, 4.0#)) / 15.0#
        ThetaRad = 1.0# + Math.Pow(B, 2.0#) * (D3 + D5 * Math.Pow(B, 2.0#))
        ThetaRad = D1 * B * ThetaRad 'Find Theta
        eta = (1.0# + Pf) / 2.0# 'calculations for k' (Scale Factor)
        aA = (1.0# + 5.0# * Pf) / 12.0#
        k = 1.0# + (aA * Math.Pow(B, 2.0#))
        k = sk0 * (1.0# + eta * Math.Pow(B, 2.0#) * k) 'Find k'
    End Sub
    ''' <summary>
    ''' Besides the GPPCOM columns, this reads A2–A8 at 169, 185, 200 and 212.
    ''' </summary>
    Public Sub PCGPOM(ByRef ZRec As String, ByRef PhiRad As Double, ByRef LamRad As Double, ByRef North As Double, ByRef East As Double, ByRef ThetaRad As Double, ByRef k As Double)
        If dbla = 0 Then dbla = 6378137.0#                 'Set default major axis If not set.
        If e2 = 0.0# Then                        'Set default e-squared (GRS 80 Ellipsoid)
            e2 = 0.00669438002290342
        End If
        If ep2 = 0.0# Then ep2 = Math.Pow(Math.Sqrt(e2) / Math.Sqrt(1 - e2), 2)
        If Mid(ZRec, 225, 2) <> "OM" Then Exit Sub
        Dim AB, BB, RotationAngle, AlphaRad, lambda_o, phi_c, Scale_Factor, eObliquity, Northing, Easting As Double
        Dim A2, A4, A6, A8, D2, D4, Zc, Delta, N_S As Double
        Dim Sin_D, Cos_D, Sin_Zc As Double
        'Call Cartographic
        AB = Val(Mid(ZRec, 19, 14))
        BB = Val(Mid(ZRec, 34, 14))
        Scale_Factor = Val(Mid(ZRec, 49, 13))
        phi_c = Val(Mid(ZRec, 63, 15))
        AlphaRad = Val(Mid(ZRec, 79, 14))
        lambda_o = Val(Mid(ZRec, 94, 14))
        RotationAngle = DegToRad(Val(Mid(ZRec, 109, 13)))
        Northing = Val(Mid(ZRec, 123, 13))
        Easting = Val(Mid(ZRec, 137, 12))
        eObliquity = Val(Mid(ZRec, 150, 18))
        A2 = Val(Mid(ZRec, 169, 15))
        A4 = Val(Mid(ZRec, 185, 14))
        A6 = Val(Mid(ZRec, 200, 11))
        A8 = Val(Mid(ZRec, 212, 8))
        ' Sin_D is the along-line coordinate (p3 in GPPCOM) and Cos_D the across-line one (L23).
        Sin_D = (East - Easting) * Math.Sin(eObliquity) + (North - Northing) * Math.Cos(eObliquity)
        Cos_D = (East - Easting) * Math.Cos(eObliquity) - (North - Northing) * Math.Sin(eObliquity)
        D2 = Math.Sinh(Cos_D / Scale_Factor)
        D4 = Math.Cosh(Cos_D / Scale_Factor)
        Sin_Zc = Math.Sin(Sin_D / Scale_Factor)
        N_S = (0.5 * Math.Log((D4 - D2 * phi_c + AlphaRad * Sin_Zc) / (D4 + D2 * phi_c - AlphaRad * Sin_Zc)) - BB) / AB
        ' (eˣ − 1)/(eˣ + 1) = tanh(x/2), so this turns isometric latitude into conformal latitude.
        Zc = 2.0# * Math.Atan((Math.Exp(N_S) - 1.0#) / (Math.Exp(N_S) + 1.0#)) 'Calc conformal latitude
        PhiRad = Zc + Math.Sin(Zc) * Math.Cos(Zc) * (A2 + A4 * Math.Cos(Zc) * Math.Cos(Zc) + A6 * Math.Pow(Math.Cos(Zc), 4.0#) + A8 * Math.Pow(Math.Cos(Zc), 6.0#))
        LamRad = RotationAngle - (1.0# / AB) * Math.Atan((D2 * AlphaRad + Sin_Zc * phi_c) / Math.Cos(Sin_D / Scale_Factor))
        Delta = (LamRad - RotationAngle) * AB
        'Angle from the central line
        D4 = Math.Sinh(AB * N_S + BB)
        D2 = Math.Cosh(AB * N_S + BB)
        ThetaRad = Math.Atan((phi_c - D4 * AlphaRad * Math.Sin(Delta)) / (D2 * AlphaRad * Math.Cos(Delta))) - eObliquity 'Theta (Convergence Angle)
        k = lambda_o * Math.Sqrt(1.0# - e2 * Math.Sin(PhiRad) ^ 2) * Math.Cos(Sin_D / Scale_Factor) / (Math.Cos(PhiRad) * Math.Cos(Delta))
    End Sub
    ''' <summary>
    ''' UTM easting/northing to USNG coordinates
    ''' </summary>
    Public Sub UTM2USNG(ByRef Hemisphere As String, ByRef PhiRad As Double, ByRef UtmZn As String, ByRef UtmX As Double, ByRef UtmY As Double, ByRef UtmPrec As Short, ByRef USNG As String, ByRef ErrMsg As String)
        ' UtmZn must be two digits "01"–"60", or no Case matches and no 100-km letters are added.
        ' UtmPrec 1, 10, 100 or 1000 gives 5, 4, 3 or 2 digits per coordinate, and any other value
        ' gives none. ErrMsg is cleared only on success.
        Dim BandIdx As Short : Dim ColLetter, RowLetter As String
        'Determine the Latitude Band Letter from the latitude & hemisphere
        ColLetter = "" : RowLetter = ""
        Dim LatDeg, NorthMod As Double
        Dim EastIdx, NorthIdx As Short
        LatDeg = PhiRad * 180.0 / Math.PI
        ' Fix truncates toward zero, giving 8° bands: 35° gives 4.
        BandIdx = Fix(LatDeg / 8.0)
        If Hemisphere = "S" Then        'Set letter for Latitude Band
            ' Southern letters count down from M and come out right only for a positive latitude;
            ' steps above 3 skip I, so 35 gives 4 → 5 → "H".
            If BandIdx > 3 Then BandIdx = BandIdx + 1
            USNG = Fmt(UtmZn, "#0") & Chr(77 - BandIdx)
        Else
            ' Northern letters count up from N, skipping O: 35° gives 4 → 5 → "S".
            If BandIdx > 0 Then BandIdx = BandIdx + 1
            USNG = Fmt(UtmZn, "#0") & Chr(BandIdx + 78)
        End If
        'Determine the 100km Grid Column Letter from Easting:
        EastIdx = Int(UtmX / 100000.0)
        NorthMod = UtmY Mod 2000000
        NorthIdx = Int(NorthMod / 100000.0) + 1.0#
        If EastIdx < 0 Then
            ErrMsg = "Invalid UTM X coordinate"
        ElseIf NorthIdx < 0 Then
            ErrMsg = "Invalid UTM Y coordinate"
        Else
            Select Case UtmZn
                Case "01", "07", "13", "19", "25", "31", "37", "43", "49", "55"
                    If NorthIdx > 8 Then NorthIdx = NorthIdx + 1
                    If NorthIdx > 14 Then NorthIdx = NorthIdx + 1
                    ColLetter = Chr(EastIdx + 64)
                    RowLetter = Chr(NorthIdx + 64)
                Case "02", "08", "14", "20", "26", "32", "38", "44", "50", "56"
                    If EastIdx > 5 Then EastIdx = EastIdx + 1
                    If NorthIdx > 3 Then NorthIdx = NorthIdx + 1
                    If NorthIdx > 9 Then NorthIdx = NorthIdx + 1
                    ColLetter = Chr(EastIdx + 73)
                    RowLetter = Chr(NorthIdx + 69)
                Case "03", "09", "15", "21", "27", "33", "39", "45", "51", "57"
                    If NorthIdx > 8 Then NorthIdx = NorthIdx + 1
                    If NorthIdx > 14 Then NorthIdx = NorthIdx + 1
                    ColLetter = Chr(EastIdx + 82)
                    RowLetter = Chr(NorthIdx + 64)
                Case "04", "10", "16", "22", "28", "34", "40", "46", "52", "58"
                    If NorthIdx > 3 Then NorthIdx = NorthIdx + 1
                    If NorthIdx > 9 Then NorthIdx = NorthIdx + 1
                    ColLetter = Chr(EastIdx + 64)
                    RowLetter = Chr(NorthIdx + 69)
                Case "05", "11", "17", "23", "29", "35", "41", "47", "53", "59"
                    If EastIdx > 5 Then EastIdx = EastIdx + 1
                    If NorthIdx > 8 Then NorthIdx = NorthIdx + 1
                    If NorthIdx > 14 Then NorthIdx = NorthIdx + 1
                    ColLetter = Chr(EastIdx + 73)
                    RowLetter = Chr(NorthIdx + 64)
                Case "06", "12", "18", "24", "30", "36", "42", "48", "54", "60"
                    If NorthIdx > 3 Then NorthIdx = NorthIdx + 1
                    If NorthIdx > 9 Then NorthIdx = NorthIdx + 1
                    If NorthIdx > 17 Then NorthIdx = NorthIdx - 22
                    ColLetter = Chr(EastIdx + 82)
                    RowLetter = Chr(NorthIdx + 69)
            End Select
            'Append Row & Column Letters to the (1 to 10-km) grid reference
            USNG = USNG + ColLetter + RowLetter
            'Format easting & northing
            Dim Strng_X, Strng_Y As String : Strng_X = UtmX.ToString("0000000.0") : Strng_Y = UtmY.ToString("0000000.0")
            ' Seven integer digits rounded to 0.1 m; characters 3–7 are metres within the square,
            ' so 512345.6 gives "12345" at 1 m and "1234" at 10 m.
            Select Case UtmPrec
                Case 1
                    USNG = USNG & Mid(Strng_X, 3, 5) : USNG = USNG & Mid(Strng_Y, 3, 5)
                Case 10
                    USNG = USNG & Mid(Strng_X, 3, 4) : USNG = USNG & Mid(Strng_Y, 3, 4)
                Case 100
                    USNG = USNG & Mid(Strng_X, 3, 3) : USNG = USNG & Mid(Strng_Y, 3, 3)
                Case 1000
                    USNG = USNG & Mid(Strng_X, 3, 2) : USNG = USNG & Mid(Strng_Y, 3, 2)
            End Select
            ErrMsg = ""
        End If 'EastIdx<0 or  NorthIdx<0
    End Sub
End Module
