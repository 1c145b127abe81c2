Module modGeoComps
    ''' <summary>
    ''' A zero in any of these means unset, and the routines fill in defaults on entry. A nonzero
    ''' value set by any caller applies to every routine.
    ''' </summary>
    Public dbla As Double
    Public e2 As Double
    Public ep2 As Double

    'radius of curvature in the direction of the azimuth
    Public Function EarthRad(ByRef PhiRad As Double, ByRef AzRad As Double) As Double
        If dbla = 0 Then dbla = 6378137
        If e2 = 0 Then e2 = 0.006694380023
        If ep2 = 0 Then ep2 = 0.00673949677548162
        ' At φ = 0, α = 0 this is dbla·(1 − e2) ≈ 6335439 m; at α = π/2 it equals N = dbla.
        Return dbla / (Math.Sqrt(1 - e2 * Math.Pow(Math.Sin(PhiRad), 2)) * (1 + ep2 * Math.Pow(Math.Cos(PhiRad), 2) * Math.Pow(Math.Cos(AzRad), 2)))
    End Function

    'Geodesic Forward (Direct) Problem
    '::   Inputs
    '::       Latitude1       '(radians)
    '::       Longitude1      '(radians)
    '::       Azimuth12       '(normalized radians)
    '::       Distance12      '(meters)
    '::
    '::   Outputs
    '::       Latitude2       '(radians)
    '::       Longitude2      '(radians)
    '::       BackAzimuth21   '(normalized radians)
    Public Sub GeoFwd(ByRef LatRad1 As Double, ByRef LonRad1 As Double, ByRef LatRad2 As Double, ByRef LonRad2 As Double, ByRef AzRad As Double, ByRef BkAzRad As Double, ByRef DistM As Double)
        On Error GoTo Errhappened2

        If dbla = 0 Then dbla = 6378137
        If e2 = 0 Then e2 = 0.006694380023
        If ep2 = 0 Then ep2 = 0.00673949677548162

        Dim tmp1, tmp2, Elong, Ns1, Zs1, Zb0, Ybb2 As Double
        Dim Yb2, Zb2, M, X As Double
        Dim dbh As Double
        dbh = dbla / (Math.Sqrt(1 - e2 * Math.Pow(Math.Sin(LatRad1), 2)))
        tmp1 = dbh * (1 - e2)
        'Get deflection of plumb line   not used here.
        tmp2 = 0.0#
        Elong = (dbh / (1 + ep2 * Math.Pow(Math.Cos(LatRad1), 2) * Math.Pow(Math.Cos(AzRad), 2)))
        'get coordinates in geodetic system
        Ns1 = dbh * Math.Cos(LatRad1)
        Zs1 = tmp1 * Math.Sin(LatRad1)
        ' Turns the arc into a chord, the reverse of the last step of GeoInv.
        M = DistM - (Math.Pow(DistM, 3) / (24 * Math.Pow(Elong, 2)))
        Zb0 = M / (2 * Elong)
        ' Ybb2 is half the central angle, from sin(ψ/2) = chord / (2·Elong). Math.Asin returns NaN
        ' rather than raising when M exceeds 2·Elong, so the error handler is not reached.
        Ybb2 = Math.Asin(Zb0)
        Yb2 = -M * (Math.Sin(LatRad1) * Math.Cos(AzRad) * Math.Cos(Ybb2) +
        Math.Cos(LatRad1) * Math.Sin(Ybb2))
        Zb2 = M * Math.Sin(AzRad) * Math.Cos(Ybb2)
        X = M * (Math.Cos(LatRad1) * Math.Cos(AzRad) * Math.Cos(Ybb2) -
        Math.Sin(LatRad1) * Math.Sin(Ybb2))

        Dim Nb2 As Double
        Dim Eb2 As Double
        Dim Rb2 As Double

        Nb2 = Ns1 + Yb2
        Eb2 = tmp2 + Zb2
        Rb2 = Zs1 + X
        ' Since (1 − e2)(1 + ep2) = 1, this inverts Z = N(1 − e2)·sin φ for a point taken on the
        ' ellipsoid.
        LatRad2 = Math.Atan((Rb2 * (1 + ep2)) / (Math.Sqrt(Math.Pow(Nb2, 2) + Math.Pow(Eb2, 2))))
        'get longitude 2
        Dim geocc As Double
        ' The arctangent of the ratio gives the longitude difference in radians.
        geocc = Math.Atan(-Eb2 / Nb2)
        LonRad2 = LonRad1 + geocc

        Dim B3B, B6B As Double

        B3B = (-Yb2 * (Math.Sin(geocc))) - (Zb2 * (Math.Cos(geocc)))
        B6B = Math.Sin(LatRad2) * (Yb2 * Math.Cos(geocc) - Zb2 * Math.Sin(geocc)) - X * Math.Cos(LatRad2)

        ' With B6B = 0 the back azimuth keeps its passed-in value.
        If (B6B = 0) Then Exit Sub
        BkAzRad = Math.Atan(Math.Abs(B3B / B6B)) 'create an orientation
        If (Math.Sign(B3B) <> -1) And (Math.Sign(B6B) = -1) Then
            BkAzRad = Math.PI - BkAzRad
        End If
        If (Math.Sign(B3B) = -1) And (Math.Sign(B6B) = -1) Then BkAzRad = Math.PI + BkAzRad
        If (Math.Sign(B3B) = -1) And (Math.Sign(B6B) <> -1) Then BkAzRad = (2 * Math.PI) - BkAzRad


        Exit Sub

Errhappened2:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Geographic Forward")
    End Sub
    'Geodesic Inverse Problem
    '::   Inputs
    '::       Latitude1       '(radians)
    '::       Longitude1      '(radians)
    '::       Latitude2       '(radians)
    '::       Longitude2      '(radians)
    '::
    '::   Outputs
    '::       Azimuth12       '(normalized radians)
    '::       BackAzimuth21   '(normalized radians)
    '::       Distance12      '(meters)
    Public Sub GeoInv(ByRef LatRad1 As Double, ByRef LonRad1 As Double, ByRef LatRad2 As Double, ByRef LonRad2 As Double, ByRef AzRad As Double, ByRef BkAzRad As Double, ByRef DistM As Double)
        If dbla = 0 Then dbla = 6378137
        If e2 = 0 Then e2 = 0.006694380023
        If ep2 = 0 Then ep2 = 0.00673949677548162
        On Error GoTo Errhappened
        Dim dbh, dbg As Double
        Dim Ns1, Zs1 As Double
        Dim Ye1, Ze1 As Double
        Dim tmp1 As Double
        Dim tmp99 As Double
        Dim geodiff As Double

        Dim a As Double
        ' This sphere radius is used only in the chord-to-arc step and does not follow dbla.
        a = 6371008.77138
        dbh = dbla / (Math.Sqrt(1 - e2 * Math.Pow(Math.Sin(LatRad1), 2)))
        tmp1 = dbh * (1 - e2)
        'Get deflection of plumb line   not used here.
        tmp99 = 0.0#
        'get coordinates in geocentric system
        Ns1 = dbh * Math.Cos(LatRad1)
        Zs1 = tmp1 * Math.Sin(LatRad1)
        Dim Rs1 As Double
        Dim Ne1 As Double
        dbg = dbla / (Math.Sqrt(1 - e2 * Math.Pow(Math.Sin(LatRad2), 2)))
        geodiff = LonRad2 - LonRad1
        Ye1 = (dbg * Math.Cos(LatRad2) * Math.Cos(geodiff))
        ' A positive geodiff makes Ze1, and so Ne1, negative; with Y > 0 that gives an azimuth in
        ' (3π/2, 2π].
        Ze1 = (-1 * dbg * Math.Cos(LatRad2) * Math.Sin(geodiff))
        Rs1 = dbg * (1 - e2) * Math.Sin(LatRad2)

        Dim Ye12 As Double
        Dim Ze12 As Double
        Dim Rs12 As Double
        Ye12 = Ye1 - Ns1
        Ze12 = Ze1 - tmp99
        Rs12 = Rs1 - Zs1
        Ne1 = Ze12
        Dim Y As Double = -Ye12 * Math.Sin(LatRad1) + Rs12 * Math.Cos(LatRad1)
        'zero condition
        If Y <> 0 Then
            ' Atan of the absolute ratio gives 0..π/2 and the signs pick the quadrant: Ne1 = 1, Y
            ' = −1 gives π − π/4 = 3π/4. Math.Sign(0) is 0, so a zero component counts as
            ' positive.
            AzRad = Math.Atan(Math.Abs(Ne1 / Y)) 'create an orientation
            If (Math.Sign(Ne1) <> -1) And (Math.Sign(Y) = -1) Then
                AzRad = Math.PI - AzRad
            End If
            If (Math.Sign(Ne1) = -1) And (Math.Sign(Y) = -1) Then AzRad = Math.PI + AzRad
            If (Math.Sign(Ne1) = -1) And (Math.Sign(Y) <> -1) Then AzRad = (2 * Math.PI) - AzRad
        End If

        'get second azimuth
        Ne1 = -1 * (Ye12 * Math.Sin(geodiff) + Ze12 * Math.Cos(geodiff))
        Y = Math.Sin(LatRad2) * (Ye12 * Math.Cos(geodiff) - Ze12 * Math.Sin(geodiff)) - Rs12 * Math.Cos(LatRad2)
        If Y <> 0 Then
            BkAzRad = Math.Atan(Math.Abs(Ne1 / Y))
            If (Math.Sign(Ne1) <> -1) And (Math.Sign(Y) = -1) Then
                BkAzRad = Math.PI - BkAzRad
            End If
            If (Math.Sign(Ne1) = -1) And (Math.Sign(Y) = -1) Then BkAzRad = Math.PI + BkAzRad
            If (Math.Sign(Ne1) = -1) And (Math.Sign(Y) <> -1) Then BkAzRad = (2 * Math.PI) - BkAzRad
        End If

        'chord distance to arc distance
        Dim chord As Double
        chord = Math.Sqrt(Math.Pow(Ye12, 2) + Math.Pow(Ze12, 2) + Math.Pow(Rs12, 2))
        ' A 100 000 m chord gains about 1.03 m here; a 10 000 m chord gains about 0.001 m.
        DistM = chord + Math.Pow(chord, 3) / (24 * Math.Pow(a, 2))
        Exit Sub
Errhappened:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Geographic Inverse")

    End Sub
    Public Sub GeoInv2(ByRef glat1 As Double, ByRef glon1 As Double, ByRef glat2 As Double, ByRef glon2 As Double, ByRef faz As Double, ByRef baz As Double, ByRef S As Double, ByRef ErrMsg As String)
        If dbla = 0 Then dbla = 6378137
        If e2 = 0 Then e2 = 0.006694380023
        If ep2 = 0 Then ep2 = 0.00673949677548162
        On Error GoTo Errhappened
        Const CO As Double = Math.PI
        Const COn As Double = Math.PI / 2
        Const TPiR As Double = 2 * Math.PI
        Const EpsE As Double = 1.45444E-10
        ' Points closer than EpsE in both latitude and longitude count as identical and return
        ' zero azimuths and zero distance.
        If ((Math.Abs(glat1 - glat2) < EpsE) And (Math.Abs(glon1 - glon2) < EpsE)) Then
            faz = 0
            baz = 0
            S = 0
            Exit Sub
        End If
        'semi-minor axis and flattening
        Dim A As Double
        Dim F As Double
        Dim G As Double

        ' A is the semi-minor axis, about 6356752.3 m with the defaults; tan U = F·tan φ below
        ' gives the reduced latitudes.
        A = dbla * Math.Sqrt(1 - e2)
        'flattening
        G = (dbla - A) / dbla
        F = 1 - G
        Dim H As Double
        H = G * G
        Dim i As Double
        i = G * H
        Dim j As Double
        j = H * H
        Dim lon1 As Double = glon1
        Dim lon2 As Double = glon2

        Dim CLon As Double
        CLon = lon2 - lon1
        ' A zero longitude difference becomes 2π, which has the same sine and cosine up to
        ' rounding; the wrap after the loop brings it back to about 0.
        If CLon = 0.0# Then CLon = CO * 2

        Dim U3 As Double
        U3 = CLon
        'local variables
        Dim InU As Short
        Dim Tant1 As Double
        InU = 0
        Dim Tant2 As Double
        Tant1 = Math.Atan(F * Math.Sin(glat1) / Math.Cos(glat1))
        Tant2 = Math.Atan(F * Math.Sin(glat2) / Math.Cos(glat2))
        Dim sinU1 As Double
        Dim cosu1 As Double
        Dim sinU2 As Double
        Dim cosu2 As Double
        sinU1 = Math.Sin(Tant1)
        cosu1 = Math.Cos(Tant1)
        sinU2 = Math.Sin(Tant2)
        cosu2 = Math.Cos(Tant2)
        Dim SigmX1 As Double
        Dim SigmU1 As Double

        Dim Sinj As Double
        Dim Cos As Double
        Dim Sin As Double
        Dim cmU3 As Double

        Dim SigmX2 As Double
        Dim SigmU2 As Double
        Dim SigmU4 As Double
        Dim CtSqA As Double
        Dim SigmU8C As Double
        Dim Sin3 As Double
        Dim SingU5 As Double
        Dim CzSqA As Double
        Dim CtCbA As Double
        Dim SC1 As Double
        Dim SC2 As Double
        Dim SC3 As Double
        Dim SC4 As Double
        Dim SigmU6CG As Double
        Dim UA As Double
        Dim UM As Double
        Dim UC As Double
        Dim UB As Double
        Dim AU1 As Double
        Dim AU2 As Double
        Dim SingU2 As Double

        Do
            InU = InU + 1
            Cos = Math.Cos(U3)
            Sin = Math.Sin(U3)
            SigmX1 = (sinU1 * sinU2) + (cosu1 * cosu2 * Cos)
            SigmU1 = Math.Sqrt(((Sin * cosu2) ^ 2) + ((sinU2 * cosu1 - (sinU1 * cosu2 * Cos)) ^ 2))
            SigmU2 = Math.Atan2(SigmU1, SigmX1)
            SigmU4 = (cosu1 * cosu2 * Sin) / SigmU1
            CtSqA = 1 - (SigmU4 * SigmU4)
            CzSqA = CtSqA * CtSqA
            CtCbA = CtSqA * CzSqA
            SC1 = G - H * (1 + G + H) * CtSqA / 4 + 3 * i * (1 + 9 * G / 4) * CzSqA / 16 - 25 * j * CtCbA / 128
            SC2 = H * (1 + G + H) * CtSqA / 4 - i * (1 + 9 * G / 4) * CzSqA / 4 + 75 * j * CtCbA / 256
            SC3 = i * (1 + 9 * G / 4) * CzSqA / 32 - 15 * j * CtCbA / 256
            SC4 = 5 * j * CtCbA / 768
            Sinj = 0.0#
            ' The guard avoids dividing by a near-zero cos²α; SigmX2 then equals cos σ.
            If (CtSqA > 5.0E-15) Then Sinj = (-2 * sinU1 * sinU2) / CtSqA
            SigmX2 = SigmX1 + Sinj
            ' By the double and triple angle identities SingU5 is cos 4σm and SingU2 is cos 6σm;
            ' likewise SigmU6CG and SigmU8C below are sin 2σ and sin 3σ.
            SingU5 = 2 * SigmX2 * SigmX2 - 1
            SingU2 = SigmX2 * (4 * SigmX2 * SigmX2 - 3)
            SigmU6CG = 2 * SigmU1 * SigmX1
            SigmU8C = SigmU1 * (3 - 4 * SigmU1 * SigmU1)
            ' S holds the longitude correction during the loop and is overwritten by the distance
            ' after it.
            S = SigmU4 * (SC1 * SigmU2 + SC2 * SigmU1 * SigmX2 + SC3 * SigmU6CG * SingU5 + SC4 * SigmU8C * SingU2)
            cmU3 = CLon + S
            Sin3 = Math.Abs(cmU3 - U3)
            U3 = CLon + S
            ' The loop makes at most eight passes. If the tolerance is not met, the eighth pass's
            ' values are used without notice.
            If ((Sin3 < 0.00000000000005) Or (InU > 7)) Then Exit Do
        Loop
        'we bypass the second step to the Direct Problem getting azimuth2 and distance12
        Dim U9 As Double
        ' U9 is e'²·cos²α; UA, UM, UC and UB scale the arc σ into distance along A.
        U9 = ep2 * CtSqA
        UA = (5 / 256) - U9 * 175 / 16384
        UA = 1 + U9 * (0.25 + U9 * (-0.046875 + U9 * UA))
        UM = U9 * (-1 / 4 + U9 * (0.0625 + U9 * (-0.029296875 + U9 * 35 / 2048)))
        UC = U9 * U9 * (-1 / 128 + U9 * (0.005859375 - U9 * 35 / 8192))
        UB = U9 * U9 * U9 * (-1 / 1536 + U9 * 5 / 6144)
        S = A * (UA * SigmU2 + UM * SigmU1 * SigmX2 + UC * SigmU6CG * SingU5 + UB * SigmU8C * SingU2)
        ' Brings the longitude difference into [−π, π] before its sign picks the default azimuths.
        If (CLon > CO) Then CLon = CLon - TPiR
        If (Math.Abs(CLon) > CO) Then CLon = CLon + TPiR
        ' The default azimuths are π/2 forward and 3π/2 back for a positive longitude difference,
        ' and the reverse for a negative one. They stand whenever both points' reduced-latitude
        ' sines are at or below 5e-15.
        faz = COn
        If (CLon < 0.0#) Then faz = 3 * faz
        baz = faz + CO
        If (baz > TPiR) Then baz = baz - TPiR
        If ((Math.Abs(sinU1) > 5.0E-15) Or (Math.Abs(sinU2) > 5.0E-15)) Then
            SingU2 = Sin * cosu2 / (sinU2 * cosu1 - Cos * sinU1 * cosu2)
            SingU5 = Sin * cosu1 / (sinU1 * cosu2 - Cos * sinU2 * cosu1)
            AU1 = SigmU4 / cosu1
            AU2 = -SigmU4 / cosu2
            faz = Math.Atan2(AU1, AU1 / SingU2)
            baz = CO - Math.Atan2(AU2, AU2 / SingU5)
        End If
        If (faz < 0.0#) Then faz = faz + TPiR
        If (baz < 0.0#) Then baz = baz + TPiR
        Exit Sub
' On error all three results are zeroed and the message goes in front of any text already in
' ErrMsg. ErrMsg is never cleared here, so the caller must empty it first.
Errhappened:
        faz = 0
        baz = 0
        S = 0
        ErrMsg = Err.Description & vbCrLf & ErrMsg

    End Sub

    Public Sub GeoToXYZ(ByRef PhiRad As Double, ByRef LamRad As Double, ByRef EHtM As Double, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)
        If (dbla = 0) Then dbla = 6378137
        If (e2 = 0) Then e2 = 0.006694380023

        Dim dbh As Double
        dbh = dbla / (Math.Sqrt(1 - e2 * Math.Pow(Math.Sin(PhiRad), 2)))
        ' With φ = 0, λ = 0, h = 0 this gives X = dbla. Passing the result through XYZToGeo
        ' returns 2π − λ, not λ.
        X = ((dbh + EHtM) * Math.Cos(PhiRad) * Math.Cos(LamRad))
        Y = ((dbh + EHtM) * Math.Cos(PhiRad) * Math.Sin(LamRad))
        Z = (((dbh * (1 - e2)) + EHtM) * Math.Sin(PhiRad))

    End Sub
    Public Sub XYZToGeo(ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByRef EHtM As Double, ByRef PhiRad As Double, ByRef LamRad As Double)
        'reference (The American Congress on Surveying and Mapping)
        If (dbla = 0) Then dbla = 6378137
        If (e2 = 0) Then e2 = 0.006694380023
        Dim Kz As Double = dbla * Math.Sqrt(1 - e2)
        'If cz < 0 then sign is negative
        If (Z < 0) Then Kz = -Kz
        'the rest of the variables
        Dim Sd As Double
        Dim Gd As Double
        Dim LGd As Double
        Dim CGd As Double
        Dim Gb As Double
        Dim gc As Double
        Dim p As Double
        Dim Aa As Double
        Dim Sa As Double
        'get distance from polar x and Y axes
        Sd = Math.Sqrt(X * X + Y * Y)
        ' Points on the polar axis return at once, leaving PhiRad, LamRad and EHtM as passed in.
        If (Sd = 0) Then Exit Sub
        'Get an A value
        Gd = (Kz * Z - (dbla * dbla - Kz * Kz)) / (dbla * Sd)
        'Get a B Value
        Gb = (Kz * Z + (dbla * dbla - Kz * Kz)) / (dbla * Sd)
        'taking locals Gd and Gb
        LGd = 4 / 3 * (Gd * Gb + 1)
        CGd = 2 * (Gd * Gd - Gb * Gb)
        p = LGd * LGd * LGd + CGd * CGd
        'taking positive conditions of p as opposed to negative results for Aa
        If p >= 0 Then
            ' Cardano's root of v³ + 3·LGd·v + 2·CGd = 0, usable when p = LGd³ + CGd² is not
            ' negative; the Else branch takes the trigonometric root of the same cubic.
            Aa = Math.Pow(Math.Sqrt(p) - CGd, 1 / 3) - Math.Pow(Math.Sqrt(p) + CGd, 1 / 3)
        Else
            Aa = 2 * Math.Sqrt(-LGd) * Math.Cos(Math.Acos(CGd / (LGd * Math.Sqrt(-LGd))) / 3)
        End If
        ' When Aa² is below |LGd| the root is recomputed from v = -(v³ + 2·CGd) / (3·LGd), the
        ' same cubic rearranged.
        If (Math.Pow(Aa, 2) < modCalcs.fabs(LGd)) Then
            Aa = -(Math.Pow(Aa, 3) + 2 * CGd) / (3 * LGd)
        End If
        Sa = (Math.Sqrt(Gd * Gd + Aa) + Gd) / 2
        gc = Math.Sqrt((Sa * Sa) + ((Gb - Aa * Sa) / (2 * Sa - Gd))) - Sa
        PhiRad = Math.Atan((dbla * (1 - gc * gc)) / (2 * Kz * gc))
        EHtM = (Sd - dbla * gc) * Math.Cos(PhiRad) + (Z - Kz) * Math.Sin(PhiRad)
        Dim EastLon As Double
        EastLon = Math.Atan2(Y, X)
        If (EastLon < 0.0#) Then
            EastLon = EastLon + (2 * Math.PI)
        End If
        ' Longitude comes back positive west in (0, 2π]. For example, X = 0, Y = 1 gives EastLon = π/2
        ' and LamRad = 3π/2, and a point on the positive X axis gives 2π, not 0.
        LamRad = (2 * Math.PI) - EastLon
    End Sub

    Public Sub GeoFwd2(ByRef glat1 As Double, ByRef glon1 As Double, ByRef glat2 As Double, ByRef glon2 As Double, ByRef faz As Double, ByRef baz As Double, ByRef S As Double)
        If (dbla = 0) Then dbla = 6378137
        If (e2 = 0) Then e2 = 0.006694380023
        Dim n, a, b, cc As Double
        Dim c, d, f, g, h, i As Double
        Dim Lng As Double
        b = dbla * Math.Sqrt(1 - e2)
        'flattening
        f = (dbla - b) / dbla
        'get the correct flattening
        g = 1 - f
        'solving the alpha 1 component
        h = g * Math.Sin(glat1) / Math.Cos(glat1)
        'azimuth at segment ends
        i = Math.Sin(faz)
        Dim w As Double = Math.Cos(faz)
        ' baz first holds 2σ1 as scratch and becomes the back azimuth only at the end; when w = 0
        ' it starts at 0.
        baz = 0
        If (w <> 0) Then
            baz = Math.Atan2(h, w) * 2
        End If
        'helps with 1/0 error
        Dim w9 As Double = 1 / (Math.Sqrt(h * h + 1))
        c = h * w9
        cc = w9 * i
        Lng = -cc * cc + 1
        ' n ends as (√(1 + u²) − 1)/(√(1 + u²) + 1), with u² = e'²·cos²α because 1/g² − 1 = e'².
        n = Math.Sqrt((1 / g / g - 1) * Lng + 1) + 1
        n = (n - 2) / n
        a = 1 - n
        a = (n * n / 4 + 1) / a
        d = (0.375 * n * n - 1) * n
        ' The starting arc is S / (b·A) with b = g·dbla, refined until successive values differ by
        ' under 5e-14.
        h = S / g / dbla / a
        'begin the forward magic
        Dim k As Double = h
        Dim t As Double
        Dim w3, sr9, w6, w7 As Double
        'get a numerical approximation to problem
        Do
            t = Math.Sin(k)
            w3 = Math.Cos(k)
            w6 = Math.Cos(baz + k)
            sr9 = w6 * w6 * 2 - 1
            a = k
            w7 = sr9 * w3
            k = sr9 + sr9 - 1
            k = (((t * t * 4 - 3) * k * w6 * d / 6 + w7) * d / 4 - w6) * t * d + h
        Loop While (Math.Abs(k - a) > 0.00000000000005)
        baz = w9 * w3 * w - c * t
        a = g * Math.Sqrt(cc * cc + baz * baz)
        d = c * w3 + w9 * t * w
        glat2 = Math.Atan2(d, a)
        a = w9 * w3 - c * t * w
        w7 = Math.Atan2(t * i, a)
        a = (((-3 * Lng + 4) * f + 4) * Lng * f / 16)
        d = ((sr9 * w3 * a + w6) * t * a + k) * cc
        glon2 = glon1 + w7 - (1 - a) * d * f
        ' Atan2 gives (−π, π], so adding π leaves the back azimuth in (0, 2π].
        baz = Math.Atan2(cc, baz) + Math.PI
    End Sub
    'take a DMS string and fix it up with leading 0s
    Public Function FixLon(ByRef strLongitude As String) As String
        'First   work out the number of characters in Field
        Dim key As Short, pos As Short
        Dim Rslt As String, strKey As String, strField As String
        Dim ascKey As Integer

        Rslt = ""

        strField = strLongitude
        For key = 1 To Len(strField)

            strKey = Mid(strField, key, 1)
            ascKey = Asc(strKey)

            ' Signs, spaces and letters are dropped, so "-45.5" and "45.5" give the same result.
            If ascKey <> 46 AndAlso (ascKey < 48 OrElse ascKey > 57) Then 'allows 0 - 9 & .
                strKey = ""
            End If

            Rslt = Rslt & strKey

        Next

        ' Pads the whole-number part to seven digits: "45.5" becomes "0000045.5". Empty, one-digit
        ' and seven-or-more-digit parts stay as they are.
        pos = InStr(1, Rslt, ".")
        If pos = 0 Then pos = Len(Rslt) + 1
        Select Case pos
            Case 3
                Rslt = "00000" & Rslt
            Case 4
                Rslt = "0000" & Rslt
            Case 5
                Rslt = "000" & Rslt
            Case 6
                Rslt = "00" & Rslt
            Case 7
                Rslt = "0" & Rslt
        End Select

        FixLon = Rslt

    End Function

    'take a DMS string and fix it up with leading 0s
    Public Function FixLat(ByRef strLatitude As String) As String
        'First   work out the number of characters in Field
        Dim key As Short, pos As Short
        Dim Rslt As String, strKey As String, strField As String
        Dim ascKey As Integer

        Rslt = ""

        strField = strLatitude
        For key = 1 To Len(strField)

            strKey = Mid(strField, key, 1)
            ascKey = Asc(strKey)

            If ascKey <> 46 AndAlso (ascKey < 48 OrElse ascKey > 57) Then 'allows 0 - 9 & .
                strKey = ""
            End If

            Rslt = Rslt & strKey

        Next

        ' Pads the whole-number part to six digits: "45.5" becomes "000045.5".
        pos = InStr(1, Rslt, ".")
        If pos = 0 Then pos = Len(Rslt) + 1
        Select Case pos
            Case 3
                Rslt = "0000" & Rslt
            Case 4
                Rslt = "000" & Rslt
            Case 5
                Rslt = "00" & Rslt
            Case 6
                Rslt = "0" & Rslt
        End Select

        FixLat = Rslt

    End Function

    Public Function Lvl_Dh(ByVal dgrav1 As Double, ByVal dgrav2 As Double, ByVal dheight1 As Double,
                           ByVal dheight2 As Double) As Double


        'this function creates height differences.
        '------------------------------------------------------------------------------------------------------
        'All variable dimentions are meters, excluding gravity of points (milliGal).
        'orthometric height takes plumb line difference into account.
        'equation: OH =  ((g2 + 4.24 / 10^8 * H2)*H2 - (g1 + 4.24 / 10^8 * H1)*H1) / ((g1 + g2)/2)
        'standard orthometric height is more common, easier to determine, and more realistic to GPS.
        'the standard orthometric height correctly compensates for plumb line deflection from Geoid.
        '-----------------------------------------------------------------------------------------------------------
        Dim Numer As Double
        'Complete first part of equation
        If dgrav1 < 900000.0# Or dgrav2 < 900000.0# Then
            dgrav1 = 0
            dgrav2 = 0
        End If
        If dgrav1 <= 0 Or dgrav2 <= 0 Then
            Lvl_Dh = dheight2 - dheight1
            Return Lvl_Dh
        End If
        dgrav1 = dgrav1 / 10 ^ 6
        dgrav2 = dgrav2 / 10 ^ 6
        ' For example, gravities of 980000 at both points with H1 = 100 and H2 = 110 give
        ' 9.80008904 / 0.98 ≈ 10.00009 m instead of 10 m.
        Numer = ((dgrav2 + (0.0000000424 * dheight2)) * dheight2) - ((dgrav1 + (0.0000000424 * dheight1)) * dheight1)
        Lvl_Dh = Numer / ((dgrav1 + dgrav2) / 2)
        Return Lvl_Dh
    End Function

    Public Function Quad(strLatDMS As String, strLonDMS As String) As String
        'converts a predef string array of lat and lonDMS and converts it into a
        'quad number conversion
        Dim latd As Integer, lats As Integer, Lond As Integer, Lons As Integer, qual As Integer
        Dim LatSec As Double, lons2 As Double, LatMtot As Double, LonMTot As Double
        ' Fields are read at fixed positions, matching the FixLat and FixLon padding; Val turns
        ' anything non-numeric into 0.
        latd = Val(Left(strLatDMS, 2))
        lats = Val(Mid(strLatDMS, 3, 2))
        LatSec = Val(Mid(strLatDMS, 5))
        Lond = Val(Left(strLonDMS, 3))
        Lons = Val(Mid(strLonDMS, 4, 2))
        lons2 = Val(Mid(strLonDMS, 6))
        'get a total value for minutes only lat / lon
        LatMtot = lats + (LatSec / 60)
        LonMTot = Lons + (lons2 / 60)
        Select Case LatMtot
            Case Is < 30
                Select Case LonMTot
                    Case Is < 30
                        qual = 2
                    Case Else
                        qual = 3
                End Select
            Case Else
                Select Case LonMTot
                    Case Is < 30
                        qual = 1
                    Case Else
                        qual = 4
                End Select
        End Select
        ' Lat "453015" and lon "0751000" give 30.25′ and 10′, so qual is 1 and the result is 45·10000 +
        ' 75·10 + 1 = "450751".
        Return latd * 10000 + Lond * 10 + qual
    End Function

    Public Sub Centroid(ByRef arrPhiRad() As Double, ByRef arrLamrad() As Double, ByRef PhiRadMn As Double, ByRef LamRadMn As Double,
                          ByRef arrAzRad() As Double, ByRef arrDistMt() As Double, ByRef ErrMsg As String)
        'returns average of the centroid for starting loop closures
        'get centroid
        Dim i As Integer, Numb As Integer
        Dim LatTot As Double, LonTot As Double, BKaz As Double
        PhiRadMn = 0
        LamRadMn = 0

        i = UBound(arrPhiRad)
        ' The outputs are resized before the bounds check, so they are replaced even when the
        ' check fails.
        ReDim arrAzRad(i)
        ReDim arrDistMt(i)
        If (LBound(arrPhiRad) <> LBound(arrLamrad)) Or (UBound(arrPhiRad) <> UBound(arrLamrad)) Then
            ErrMsg = "Latitude array does not match Longitude array!"
            Exit Sub
        End If
        For i = LBound(arrPhiRad) To UBound(arrPhiRad)
            LatTot = LatTot + arrPhiRad(i)
            LonTot = LonTot + arrLamrad(i)
            Numb = Numb + 1
        Next
        ' The centre is the plain arithmetic mean of the radian values.
        PhiRadMn = LatTot / Numb
        LamRadMn = LonTot / Numb
        'get geodetic inv for each station
        For i = LBound(arrPhiRad) To UBound(arrPhiRad)
            ' Each azimuth and distance runs from the centre to the station; back azimuths are
            ' discarded.
            GeoInv(PhiRadMn, LamRadMn, arrPhiRad(i), arrLamrad(i), arrAzRad(i), BKaz, arrDistMt(i))
        Next
        ErrMsg = ""
    End Sub

    Public Function GeoDistReduct(PhiRad As Double, AzRad As Double, k As Double, D0 As Double, dH1 As Double, H1 As Double, N1 As Double, dH2 As Double, H2 As Double, N2 As Double, DesiredDistType As String) As Double
        ' Delta - 1 is deltaH + elevation of P1 of instrument
        'H1 elevation of point 1
        'N1 geoid height of P1
        'Delta - 2 is deltaH + elevation of P2 of target/reflector
        'H2 elevation of point 2
        'N2 geoid height of P2
        If k = 0 Then
            ' A zero k becomes 0.18, which also keeps Ro = R/k below finite.
            k = 0.18
        End If

        ' A zero N2 takes the geoid height of N1.
        If N2 = 0 Then N2 = N1

        'get a measured slope distance
        'Ridus of curviture = a/k
        Dim R As Double
        R = EarthRad(PhiRad, AzRad)
        'get slope distance in sea level from Horizontal
        Dim Srho As Double
        Srho = D0 - ((k - k ^ 2) * ((D0 ^ 3) / (12 * R ^ 2)))
        'convert slope distance into chord distance, refract Spho into Sigma P1P2
        'dH1 = Delta -1
        'H1 = Elevation of instrument
        'N1 = Geoid height at first object
        'dH2 = delta 2
        'H2 = Target/Reflector Elevation
        'N2 = Geoid height at 2nd object
        'SigmP1P2 = chord distance, reduced to geoid
        Dim Ro As Double
        Dim c As Double
        Dim Sigmp1p2 As Double
        Dim Op1a1 As Double
        Dim Op2a2 As Double
        Dim p1 As Double
        Dim p2 As Double
        Ro = R / k
        'the chord distance (sigmp1p2) is the distance formed by the secant line &
        'connecting two ellipsoidal heights
        c = 2 * Ro * Math.Sin(Srho / (2 * Ro))
        'get EHs
        Op1a1 = H1 + dH1
        Op2a2 = H2 + dH2
        'get delta h
        p1 = c ^ 2 - (Op1a1 - Op2a2) ^ 2
        p2 = (1 + Op1a1 / R) * (1 + Op2a2 / R)
        Sigmp1p2 = Math.Sqrt(p1 / p2)
        'get central angle
        Dim a As Double
        a = 2 * R * Math.Asin(Sigmp1p2 / (2 * R))
        'Get mean needed to calculate arc length
        Dim SigmaH As Double
        SigmaH = Math.Sqrt((Sigmp1p2 ^ 2) * (1 + (H1 / R)) * (1 + (H2 / R)) + (H1 - H2) ^ 2)
        'get geoid heights
        Dim v1 As Double
        Dim v2 As Double
        ' Only the "E" and "EC" results include geoid heights.
        v1 = Op1a1 + N1
        v2 = Op2a2 + N2
        Dim delgeoid As Double
        Dim geocsigm As Double
        Dim geocarc As Double
        delgeoid = v1 - v2
        geocsigm = Math.Sqrt((c ^ 2 - (delgeoid ^ 2)) / ((1 + v1 / R) * (1 + v2 / R)))
        geocarc = 2 * R * Math.Asin(geocsigm / (2 * R))
        ' Any other code returns 0.
        Select Case DesiredDistType
            Case "E" 'meridianal
                Return geocarc
            Case "EC" 'ECEF chord measurement
                Return geocsigm
            Case "M"
                Return SigmaH
            Case "S"
                Return a
            Case Else
                Return 0
        End Select
    End Function
End Module
