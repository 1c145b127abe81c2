Option Strict Off
Option Explicit On

Partial Module modChkVObs

    ''' <summary>
    ''' Writes one error entry to the report on file number F2: the record, an optional caret line,
    ''' the message, then two blank lines. It adds one to NumErrs, so each call counts as exactly
    ''' one error.
    ''' </summary>
    Private Sub PrntErr(ByRef F2 As Short, ByRef Rec As String, ByRef StartCol As Short, ByRef NumChar As Short, ByRef RecNum As Integer, ByRef ErrMsg As String, ByRef NumErrs As Integer)
        ' The record is written exactly as passed, so the caret line that follows lines up with it
        ' column for column.
        PrintLine(F2, Rec)
        ' The carets line up under the faulty columns. For example, StartCol 5 and NumChar 3 give
        ' four spaces and then "^^^", under columns 5 to 7. No caret line is written when StartCol
        ' is less than 1 or NumChar is 0 or less.
        If StartCol >= 1 And NumChar > 0 Then PrintLine(F2, Space(StartCol - 1) & New String("^"c, NumChar))
        PrintLine(F2, TAB(5), "--(Error) Line " & Format(RecNum, "#####0 ") & ErrMsg)
        ' Two blank lines separate this entry from the next one in the report.
        PrintLine(F2, "")
        PrintLine(F2, "")
        ' NumErrs is ByRef, so the caller's running total goes up by one for every entry written,
        ' whether or not a caret line was printed.
        NumErrs = NumErrs + 1
        ' ErrMsg is ByRef, so the caller's message is cleared here. The caller must build a fresh
        ' message before the next call.
        ErrMsg = ""
    End Sub

    ''' <summary>
    ''' Writes one warning entry in the same layout as PrntErr and adds one to NumWarn. An empty Rec
    ''' writes only the message line, for warnings that are not tied to a record.
    ''' </summary>
    Private Sub PrntWarn(ByRef F2 As Short, ByRef Rec As String, ByRef StartCol As Short, ByRef NumChar As Short, ByRef RecNum As Integer, ByRef ErrMsg As String, ByRef NumWarn As Integer)
        ' An empty Rec skips both the record line and the caret line. In that case StartCol and
        ' NumChar are never read, so any values are accepted.
        If Rec <> "" Then
            PrintLine(F2, Rec)
            ' This caret line has no column check, unlike PrntErr. When Rec is not empty, StartCol
            ' must be at least 1 and NumChar at least 0, because Space and New String reject
            ' negative counts.
            PrintLine(F2, Space(StartCol - 1) & New String("^"c, NumChar))
        End If
        PrintLine(F2, TAB(5), "--(WARNING) Line " & Format(RecNum, "#####0 ") & ErrMsg)

        PrintLine(F2, "")
        PrintLine(F2, "")
        ' As in PrntErr, the caller's message is cleared here, so the next warning needs a freshly
        ' built ErrMsg.
        ErrMsg = ""
        ' NumWarn is ByRef and goes up by one for each call, including calls with an empty Rec.
        NumWarn = NumWarn + 1
    End Sub

    '** Independent functions
    Function IsValidLatLonVDatum(ByRef strLatLon As String, ByRef strVDatum As String) As Boolean
        ' The result stays False unless a branch below sets it. The Virgin Islands branch depends
        ' on this when none of its polygons contains the point.
        IsValidLatLonVDatum = False
        ' Both arrays are Double arrays. They stay unsized until a Case branch ReDims them, and
        ' Case Else never uses them. Every branch that tests a position uses one layout: element 0
        ' holds the test point, and elements 1 up to the upper bound hold the polygon ring, with
        ' the last element repeating element 1. The filled pair is then passed to IsPtInPolygon.
        Dim polyLons(), polyLats() As Double
        ' Each datum code is matched as an exact string. Any code not listed reaches Case Else and
        ' is accepted without a position check.
        Select Case strVDatum
            ' Both codes share this one continental outline. The result is True only when
            ' IsPtInPolygon reports the point inside it.
            Case "29", "88"
                'NAVD 88/MHHW U.S. based
                'Check if lat/long is outside polygon boundary
                ReDim polyLons(68)
                ' Upper bound 68 gives the test point, 67 distinct vertices, and the closing copy.
                ' polyLons and polyLats must always be given the same bound.
                ReDim polyLats(68)
                'element 0 is the point to check
                polyLons(0) = -DMSToDeg(Mid(strLatLon, 7))
                ' The latitude is taken from the first six characters of strLatLon, and the
                ' longitude from character 7 to the end. The longitude result is negated so it
                ' matches the negative vertex longitudes; a result of 77.5 becomes -77.5.
                polyLats(0) = DMSToDeg(Left(strLatLon, 6))
                ' Vertex 1 is repeated as the last vertex to close the ring. When vertices are
                ' added or removed, both ReDim bounds must be changed so the closing copy stays in
                ' the final element.
                polyLons(1) = -87.9657242574078
                ' Consecutive vertices form the edges of the outline, so their order matters. A
                ' new vertex must go between the two neighbours it belongs between, and every
                ' later index must move up by one.
                polyLats(1) = 74.1349928636128
                polyLons(2) = -111.356320225112
                polyLats(2) = 73.8199204684146
                polyLons(3) = -128.598887984258
                polyLats(3) = 75.0708873463354
                polyLons(4) = -166.846330390929
                polyLats(4) = 69.6250946508982
                polyLons(5) = -168.534733712283
                polyLats(5) = 65.675126248818
                polyLons(6) = -166.742563257832
                polyLats(6) = 61.6782866665732
                polyLons(7) = -165.241681569058
                polyLats(7) = 60.0022844696676
                polyLons(8) = -165.142838431655
                polyLats(8) = 54.2246738056941
                polyLons(9) = -162.919554797258
                polyLats(9) = 54.5410663868324
                polyLons(10) = -159.219880332402
                polyLats(10) = 54.6794573028445
                polyLons(11) = -156.348442810491
                polyLats(11) = 56.7965310179962
                polyLons(12) = -152.941223318976
                polyLats(12) = 58.678539103899
                polyLons(13) = -144.478009722058
                polyLats(13) = 59.5267945032475
                polyLons(14) = -138.391513223388
                polyLats(14) = 58.8451897532966
                polyLons(15) = -133.508454821344
                polyLats(15) = 54.4990918217673
                polyLons(16) = -131.31781323358
                polyLats(16) = 54.3272338648502
                polyLons(17) = -129.485243158314
                polyLats(17) = 50.8760157714296
                polyLons(18) = -125.913843622762
                polyLats(18) = 48.4100846023411
                polyLons(19) = -124.894028693951
                polyLats(19) = 40.2544631997908
                polyLons(20) = -120.686807950791
                polyLats(20) = 34.3424207625632
                polyLons(21) = -119.512432509936
                polyLats(21) = 34.2534058975999
                polyLons(22) = -118.091997735218
                polyLats(22) = 33.5285089266365
                polyLons(23) = -117.204742166353
                polyLats(23) = 32.4916753977629
                polyLons(24) = -115.440080481021
                polyLats(24) = 27.6512573266655
                polyLons(25) = -111.791756466269
                polyLats(25) = 22.8517990985408
                polyLons(26) = -105.431611257964
                polyLats(26) = 18.0287061826341
                polyLons(27) = -92.4152230116918
                polyLats(27) = 14.1312572162508
                polyLons(28) = -90.0301145084818
                polyLats(28) = 15.9435162787084
                polyLons(29) = -90.509397860197
                polyLats(29) = 17.3683483124391
                polyLons(30) = -87.5729497553589
                polyLats(30) = 17.9518077065445
                polyLons(31) = -86.3746819427054
                polyLats(31) = 22.1415212123178
                polyLons(32) = -90.3482840933388
                polyLats(32) = 21.3165163225206
                polyLons(33) = -95.7086339587329
                polyLats(33) = 19.5416754717478
                polyLons(34) = -96.8444476589267
                polyLats(34) = 24.9537854922589
                polyLons(35) = -96.998384926284
                polyLats(35) = 27.4000795733503
                polyLons(36) = -93.66949171782
                polyLats(36) = 29.4713024123355
                polyLons(37) = -91.4309200109665
                polyLats(37) = 28.9751191599574
                polyLons(38) = -89.0379343280456
                polyLats(38) = 28.827539818135
                polyLons(39) = -86.3697374882783
                polyLats(39) = 30.2115555104742
                polyLons(40) = -86.3447390487311
                polyLats(40) = 30.2112087053669
                polyLons(41) = -85.1284929635205
                polyLats(41) = 29.2926392729993
                polyLons(42) = -84.097970810944
                polyLats(42) = 29.7876966100332
                polyLons(43) = -82.9257966682436
                polyLats(43) = 28.9268441125276
                polyLons(44) = -83.2824940447296
                polyLats(44) = 27.6647965527211
                polyLons(45) = -81.2082431777377
                polyLats(45) = 25.1011751325591
                polyLons(46) = -81.781065949246
                polyLats(46) = 24.8588811730478
                polyLons(47) = -81.8768048727449
                polyLats(47) = 24.4660578535847
                polyLons(48) = -80.0707142627463
                polyLats(48) = 24.2828642208541
                polyLons(49) = -79.7070543648816
                polyLats(49) = 26.850599446024
                polyLons(50) = -75.3930902339181
                polyLats(50) = 35.1542796955882
                polyLons(51) = -73.55638946474
                polyLats(51) = 40.2975803828279
                polyLons(52) = -71.7594154988173
                polyLats(52) = 41.014781135566
                polyLons(53) = -71.6576837596036
                polyLats(53) = 41.2983284376683
                polyLons(54) = -71.182212937166
                polyLats(54) = 41.2554445944131
                polyLons(55) = -70.598243312726
                polyLats(55) = 41.5153551093339
                polyLons(56) = -70.0257367292958
                polyLats(56) = 41.4945831756816
                polyLons(57) = -69.6472842793643
                polyLats(57) = 41.691760444547
                polyLons(58) = -70.2445940524361
                polyLats(58) = 43.2349962145205
                polyLons(59) = -66.9546138439
                polyLats(59) = 44.206857819822
                polyLons(60) = -66.3766041557868
                polyLats(60) = 42.9808447092283
                polyLons(61) = -58.6551480395068
                polyLats(61) = 45.1876720842978
                polyLons(62) = -60.3790290392894
                polyLats(62) = 47.2770388159165
                polyLons(63) = -62.1082005893003
                polyLats(63) = 46.8414063753996
                polyLons(64) = -65.0643604265907
                polyLats(64) = 50.1389889702692
                polyLons(65) = -60.6494486524659
                polyLats(65) = 49.6336744381679
                polyLons(66) = -53.756232476541
                polyLats(66) = 52.6666612228314
                polyLons(67) = -64.7473774548467
                polyLats(67) = 73.8188661728377
                polyLons(68) = -87.9657242574078
                polyLats(68) = 74.1349928636128
                ' True means the point lies inside the continental coastal outline, which is where
                ' codes 29 and 88 apply.
                IsValidLatLonVDatum = IsPtInPolygon(polyLons, polyLats)
            ' Codes 55 and 85 are checked only against this outline. A point that lies inside the
            ' continental outline used for 29 and 88, but outside this one, returns False for
            ' these codes.
            Case "55", "85"
                ' Upper bound 24 holds the test point in element 0, 23 distinct vertices, and the
                ' closing copy of vertex 1.
                ReDim polyLons(24)
                ReDim polyLats(24)
                ' The test point is converted the same way as in the continental branch: the
                ' longitude is negated, and the latitude is used as read.
                polyLons(0) = -DMSToDeg(Mid(strLatLon, 7))
                polyLats(0) = DMSToDeg(Left(strLatLon, 6))

                'NAVD 88/MHW US Great Lakes
                polyLons(1) = -90.4221933371733
                polyLats(1) = 46.2634323734378
                polyLons(2) = -87.3762341612551
                polyLats(2) = 46.2873575490452
                polyLons(3) = -88.4327181865112
                polyLats(3) = 44.5704631813689
                polyLons(4) = -88.3620604691241
                polyLats(4) = 43.0829386508438
                polyLons(5) = -87.8661463977022
                polyLats(5) = 41.4094630022785
                polyLons(6) = -87.2742521666074
                polyLats(6) = 41.2474481910158
                polyLons(7) = -86.0448998521464
                polyLats(7) = 41.8549498315901
                polyLons(8) = -85.9992657337155
                polyLats(8) = 43.9758985898622
                polyLons(9) = -84.1092041679796
                polyLats(9) = 44.8859010454589
                polyLons(10) = -84.2883513884454
                polyLats(10) = 43.6075176417835
                polyLons(11) = -82.8132535152328
                polyLats(11) = 43.0110306148576
                polyLons(12) = -84.3897627101405
                polyLats(12) = 41.1553125571715
                polyLons(13) = -81.6023797066203
                polyLats(13) = 41.2110766609106
                polyLons(14) = -78.5989459870519
                polyLats(14) = 42.532421161466
                polyLons(15) = -75.6937618922388
                polyLats(15) = 43.195196106342
                polyLons(16) = -75.7124906125733
                polyLats(16) = 44.6652403524004
                polyLons(17) = -78.9540702257671
                polyLats(17) = 44.1735416593668
                polyLons(18) = -80.6860153016714
                polyLats(18) = 46.1976515658634
                polyLons(19) = -83.9073718180951
                polyLats(19) = 46.6153880471145
                polyLons(20) = -85.2188713323903
                polyLats(20) = 48.722839557375
                polyLons(21) = -88.3050707701864
                polyLats(21) = 49.2704016809892
                polyLons(22) = -89.56863880643
                polyLats(22) = 48.4502360803933
                polyLons(23) = -92.9627079662572
                polyLats(23) = 46.6371238384147
                polyLons(24) = -90.4221933371733
                polyLats(24) = 46.2634323734378
                ' Here the result comes straight from the inside test, just as in the continental
                ' branch.
                IsValidLatLonVDatum = IsPtInPolygon(polyLons, polyLats)
            Case "As"
                'MHW American Samoa
                ReDim polyLons(6)
                ReDim polyLats(6)
                ' The longitude is negated as in the other western-hemisphere branches. Only this
                ' branch also negates the latitude, in the next step.
                polyLons(0) = -DMSToDeg(Mid(strLatLon, 7))
                ' Unlike the other branches, the latitude is negated here as well. An unsigned
                ' latitude in the record becomes south latitude; for example 13.6 becomes -13.6,
                ' which is the range of the Samoa vertices.
                polyLats(0) = -DMSToDeg(Left(strLatLon, 6))
                polyLons(1) = -172.533426169645
                polyLats(1) = -13.8294450605093
                polyLons(2) = -172.205898018551
                polyLats(2) = -13.8098155905429
                polyLons(3) = -172.120117265301
                polyLats(3) = -13.6853646003514
                polyLons(4) = -172.297681256313
                polyLats(4) = -13.4071068758953
                polyLons(5) = -172.856003757724
                polyLats(5) = -13.4903532455044
                polyLons(6) = -172.533426169645
                polyLats(6) = -13.8294450605093
                ' A point that the record gives with a south-latitude value would be negated back
                ' to north and fall outside these vertices. This branch relies on the latitude
                ' being stored unsigned.
                IsValidLatLonVDatum = IsPtInPolygon(polyLons, polyLats)
            Case "LT"
                ' Lowest Tide
                'valid unless the point lies within these polygons
                IsValidLatLonVDatum = True
                ' Upper bound 36 holds the test point, 35 distinct vertices, and the closing copy.
                ReDim polyLons(36)
                ReDim polyLats(36)
                polyLons(0) = -DMSToDeg(Mid(strLatLon, 7))
                ' The latitude is used as read and the longitude is negated, the same conversion
                ' as the continental branch. That means the same strLatLon gives the same test
                ' point in both branches.
                polyLats(0) = DMSToDeg(Left(strLatLon, 6))

                ' The logic here is the reverse of the other branches. This ring marks where the
                ' code is rejected, so a point inside it returns False and every other point
                ' returns True.
                polyLons(1) = -154.441646963843   'United States (Alaska)
                polyLats(1) = 65.0368164316013
                polyLons(2) = -161.310411061373
                polyLats(2) = 61.2874340988155
                polyLons(3) = -156.013296210267
                polyLats(3) = 60.1379686451448
                polyLons(4) = -151.893153218624
                polyLats(4) = 62.9403246613206
                polyLons(5) = -133.811872575671
                polyLats(5) = 61.0730638488618
                polyLons(6) = -127.403185139913
                polyLats(6) = 54.2315833850885
                polyLons(7) = -119.493038115594
                polyLats(7) = 49.7786930462762
                polyLons(8) = -121.861954370268
                polyLats(8) = 45.3775719093125
                polyLons(9) = -121.14118122277
                polyLats(9) = 38.2622470141951
                polyLons(10) = -115.48888649707
                polyLats(10) = 33.9672617144784
                polyLons(11) = -107.478390592263
                polyLats(11) = 26.5754007561264
                polyLons(12) = -101.57157495237
                polyLats(12) = 18.7936329495326
                polyLons(13) = -98.4419756129282
                polyLats(13) = 19.1169596010431
                polyLons(14) = -99.3845488607263
                polyLats(14) = 27.7563682016535
                polyLons(15) = -92.4997255373019
                polyLats(15) = 30.8905447882144
                polyLons(16) = -85.3009746911214
                polyLats(16) = 31.0105543755341
                polyLons(17) = -82.3291193482843
                polyLats(17) = 32.6671823337062
                polyLons(18) = -77.4949067537111
                polyLats(18) = 35.698413872371
                polyLons(19) = -78.5545694900322
                polyLats(19) = 39.1477555069143
                polyLons(20) = -68.3505430628386
                polyLats(20) = 45.4791572850124
                polyLons(21) = -69.2302798803891
                polyLats(21) = 46.8855568709976
                polyLons(22) = -80.9300162606281
                polyLats(22) = 40.4908939777902
                polyLons(23) = -88.9257723230979
                polyLats(23) = 41.0347375946044
                polyLons(24) = -88.8850797819803
                polyLats(24) = 45.4654664848373
                polyLons(25) = -94.8805469665811
                polyLats(25) = 45.9744776062518
                polyLons(26) = -88.0460775154414
                polyLats(26) = 50.3148255785273
                polyLons(27) = -78.3544267004437
                polyLats(27) = 45.5700564315114
                polyLons(28) = -62.0153550133965
                polyLats(28) = 52.4361949691739
                polyLons(29) = -72.8522902419009
                polyLats(29) = 58.46462030666
                polyLons(30) = -78.3399880590453
                polyLats(30) = 49.259255613471
                polyLons(31) = -96.810876714593
                polyLats(31) = 57.3660739767863
                polyLons(32) = -95.3621661777255
                polyLats(32) = 63.3505354989411
                polyLons(33) = -115.336640829115
                polyLats(33) = 66.5811594422341
                polyLons(34) = -134.727743921866
                polyLats(34) = 67.4900260107069
                polyLons(35) = -162.632564672004
                polyLats(35) = 68.5586215645603
                polyLons(36) = -154.441646963843
                polyLats(36) = 65.0368164316013
                ' A point outside this outline, or a failed inside test, leaves the True set above
                ' in place.
                If IsPtInPolygon(polyLons, polyLats) Then IsValidLatLonVDatum = False
            ' Both codes share one outline. Only these two codes and NM convert the longitude with
            ' 360 minus the value instead of negating it.
            Case "G1", "GU"
                ' Upper bound 11 holds the test point, ten distinct vertices, and the closing
                ' copy.
                ReDim polyLons(11)
                ReDim polyLats(11)
                ' Guam lies in the eastern hemisphere, and its vertices use east-positive degrees.
                ' 360 minus a west-positive longitude converts it to that form. For example, 215.2
                ' west becomes 144.8 east.
                polyLons(0) = 360 - DMSToDeg(Mid(strLatLon, 7))
                ' Only the longitude is converted here. The latitude stays positive, matching the
                ' north-latitude vertices below.
                polyLats(0) = DMSToDeg(Left(strLatLon, 6))

                'NAVD 88/MHW Guam
                polyLons(1) = 144.633760347326
                polyLats(1) = 13.227410845338
                polyLons(2) = 144.736254997028
                polyLats(2) = 13.2394107334332
                polyLons(3) = 144.786298611328
                polyLats(3) = 13.2940434598657
                polyLons(4) = 144.800256087628
                polyLats(4) = 13.41272928361
                polyLons(5) = 144.934084417879
                polyLats(5) = 13.516197429653
                polyLons(6) = 144.96524431689
                polyLats(6) = 13.600898087868
                polyLons(7) = 144.921378484476
                polyLats(7) = 13.616101374834
                polyLons(8) = 144.8500206007
                polyLats(8) = 13.6802623079713
                polyLons(9) = 144.785932314024
                polyLats(9) = 13.5220608745334
                polyLons(10) = 144.606902179452
                polyLats(10) = 13.4702478006717
                polyLons(11) = 144.633760347326
                polyLats(11) = 13.227410845338
                IsValidLatLonVDatum = IsPtInPolygon(polyLons, polyLats)
            Case "NM"
                'NAVD 88/MHW Northern Mariana Islands
                ReDim polyLons(7)
                ReDim polyLats(7)
                ' This uses the same 360-minus conversion as Guam, because these vertices are also
                ' east-positive.
                polyLons(0) = 360 - DMSToDeg(Mid(strLatLon, 7))
                ' The latitude is used as read, as in the Guam branch.
                polyLats(0) = DMSToDeg(Left(strLatLon, 6))
                polyLons(1) = 145.267032498951
                polyLats(1) = 14.1062991175798
                polyLons(2) = 145.628832938975
                polyLats(2) = 14.814293642083
                polyLons(3) = 145.893058896773
                polyLats(3) = 15.3336630376117
                polyLons(4) = 145.704562463884
                polyLats(4) = 15.2559218328239
                polyLons(5) = 145.553114836438
                polyLats(5) = 15.026008311169
                polyLons(6) = 145.08025533988
                polyLats(6) = 14.0764526479778
                polyLons(7) = 145.267032498951
                polyLats(7) = 14.1062991175798
                IsValidLatLonVDatum = IsPtInPolygon(polyLons, polyLats)
            Case "PR"
                'NAVD 88/MHW Puerto Rico
                ReDim polyLons(14)
                ReDim polyLats(14)
                ' The sign handling matches the continental branch: the longitude is negated and
                ' the latitude is used as read.
                polyLons(0) = -DMSToDeg(Mid(strLatLon, 7))
                polyLats(0) = DMSToDeg(Left(strLatLon, 6))
                polyLons(1) = -67.3008972139245
                polyLats(1) = 18.364796982804
                polyLons(2) = -67.2652781522847
                polyLats(2) = 17.95083419292
                polyLons(3) = -67.1844573922466
                polyLats(3) = 17.8719750756733
                polyLons(4) = -66.4862866517938
                polyLats(4) = 17.9469169141396
                polyLons(5) = -66.2753232196103
                polyLats(5) = 17.909833347926
                polyLons(6) = -66.1526132580902
                polyLats(6) = 17.9160536934392
                polyLons(7) = -65.8327934442323
                polyLats(7) = 17.9996674326097
                polyLons(8) = -65.5586674548323
                polyLats(8) = 18.2405675902182
                polyLons(9) = -65.6144473293509
                polyLats(9) = 18.395085145854
                polyLons(10) = -65.8471572506261
                polyLats(10) = 18.4450944691887
                polyLons(11) = -66.1317106821671
                polyLats(11) = 18.4853894982112
                polyLons(12) = -67.1244932398749
                polyLats(12) = 18.5369719863179
                polyLons(13) = -67.1783636464349
                polyLats(13) = 18.4822253659084
                polyLons(14) = -67.3008972139245
                polyLats(14) = 18.364796982804
                IsValidLatLonVDatum = IsPtInPolygon(polyLons, polyLats)
            Case "VI"
                'NAVD 88/MHW U.S. Virgin Islands
                ReDim polyLons(7)
                ReDim polyLats(7)
                ' The same negated longitude and as-read latitude are computed again before each
                ' of the three rings.
                polyLons(0) = -DMSToDeg(Mid(strLatLon, 7))
                polyLats(0) = DMSToDeg(Left(strLatLon, 6))
                polyLons(1) = -64.9166254103834
                polyLats(1) = 17.6723175664741
                polyLons(2) = -64.7804060990931
                polyLats(2) = 17.6720321752594
                polyLons(3) = -64.5029992734904
                polyLats(3) = 17.756634945752
                polyLons(4) = -64.7723859278783
                polyLats(4) = 17.7964913680556
                polyLons(5) = -64.839759735965
                polyLats(5) = 17.7680483945204
                polyLons(6) = -64.8883254064397
                polyLats(6) = 17.7778258569844
                polyLons(7) = -64.9166254103834
                polyLats(7) = 17.6723175664741
                ' The Virgin Islands are tested as three separate polygons. The first polygon that
                ' contains the point returns True at once, and the rest are skipped.
                If IsPtInPolygon(polyLons, polyLats) Then
                    ' The function result is set before Exit Function, so True is what the caller
                    ' receives. Without this assignment, the False from the start would be
                    ' returned.
                    IsValidLatLonVDatum = True
                    Exit Function
                End If
                ' ReDim without Preserve discards the earlier contents. That is why the test point
                ' is written again into element 0 before each later polygon.
                ReDim polyLons(10)
                ' The second ring has upper bound 10: the test point, nine distinct vertices, and
                ' the closing copy.
                ReDim polyLats(10)
                ' This has to be written again because the ReDim above cleared element 0 to zero.
                ' Without it, the second ring would be tested against the point at zero degrees.
                polyLons(0) = -DMSToDeg(Mid(strLatLon, 7))
                polyLats(0) = DMSToDeg(Left(strLatLon, 6))
                polyLons(1) = -64.7972961144335
                polyLats(1) = 18.3574011936429
                polyLons(2) = -64.8033266394975
                polyLats(2) = 18.3290388347891
                polyLons(3) = -64.7904166964658
                polyLats(3) = 18.3092342963321
                polyLons(4) = -64.7650752085745
                polyLats(4) = 18.3087369482922
                polyLons(5) = -64.7471690543261
                polyLats(5) = 18.314329611867
                polyLons(6) = -64.7010093987116
                polyLats(6) = 18.2946940822692
                polyLons(7) = -64.6496877708531
                polyLats(7) = 18.3410344955635
                polyLons(8) = -64.6910490175957
                polyLats(8) = 18.3635030164202
                polyLons(9) = -64.7478910121269
                polyLats(9) = 18.3764339812671
                polyLons(10) = -64.7972961144335
                polyLats(10) = 18.3574011936429
                ' A point inside this second ring returns True. The third ring is then never
                ' built.
                If IsPtInPolygon(polyLons, polyLats) Then
                    IsValidLatLonVDatum = True
                    Exit Function
                End If
                ' The third and largest ring has upper bound 20: the test point, 19 distinct
                ' vertices, and the closing copy.
                ReDim polyLons(20)
                ReDim polyLats(20)
                ' As before, the ReDim has just cleared element 0, so the test point is written
                ' into it again.
                polyLons(0) = -DMSToDeg(Mid(strLatLon, 7))
                polyLats(0) = DMSToDeg(Left(strLatLon, 6))
                polyLons(1) = -65.028051711717
                polyLats(1) = 18.3396656630547
                polyLons(2) = -64.9633324391236
                polyLats(2) = 18.3220121049846
                polyLons(3) = -64.9433303222113
                polyLats(3) = 18.3311292118557
                polyLons(4) = -64.9327347318363
                polyLats(4) = 18.321427232582
                polyLons(5) = -64.9083612185009
                polyLats(5) = 18.3074772489644
                polyLons(6) = -64.8787721595954
                polyLats(6) = 18.3009519644911
                polyLons(7) = -64.8614348961377
                polyLats(7) = 18.3053674239073
                polyLons(8) = -64.8337859720354
                polyLats(8) = 18.3145964195818
                polyLons(9) = -64.8305312474072
                polyLats(9) = 18.3247509062484
                polyLons(10) = -64.8422023128658
                polyLats(10) = 18.3383905830334
                polyLons(11) = -64.8630504189957
                polyLats(11) = 18.3506647882348
                polyLons(12) = -64.8907712129332
                polyLats(12) = 18.3630885406626
                polyLons(13) = -64.9415490932811
                polyLats(13) = 18.3840961019551
                polyLons(14) = -64.9545020236938
                polyLats(14) = 18.3782935590548
                polyLons(15) = -64.964372812766
                polyLats(15) = 18.3727312983464
                polyLons(16) = -64.9960100684778
                polyLats(16) = 18.3738505186552
                polyLons(17) = -65.0057291910518
                polyLats(17) = 18.3690809554179
                polyLons(18) = -65.0402177014131
                polyLats(18) = 18.3602902333933
                polyLons(19) = -65.0450236742632
                polyLats(19) = 18.3502633110078
                polyLons(20) = -65.028051711717
                polyLats(20) = 18.3396656630547
                ' This is the last chance for this code. If the point is outside this ring as
                ' well, no assignment follows, and the function returns the False set at its
                ' start.
                If IsPtInPolygon(polyLons, polyLats) Then
                    IsValidLatLonVDatum = True
                    Exit Function
                End If
            ' If none of the three Virgin Islands polygons contains the point, the function ends
            ' with the False set at its start.
            Case Else
                ' Every other datum code, including an empty one, is accepted without any position
                ' check.
                IsValidLatLonVDatum = True
        End Select
    End Function

End Module
