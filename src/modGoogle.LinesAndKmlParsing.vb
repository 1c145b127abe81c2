' Writes KML line placemarks to a file opened by number, and parses arrays of KML or XML text
' lines into fixed-width coordinate records or polygon vertex arrays. GooglePlotLine writes a
' whole two-point line in one call. A multi-point line needs GoogleStartLineString, then one
' GoogleCoordinate per vertex, then GoogleEndLineString, all on the same file number. The parsers
' match a marker line after trimming and stripping tabs, then read coordinates from lines at fixed
' offsets after it. They turn western longitudes into positive values and build fixed-position
' strings through DegToDMS, and ParseOPUSxml classifies its lines with GetTag.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Drawing.Printing
Imports System.Math
Imports System.IO
Imports System.Text
Imports VB = Microsoft.VisualBasic

Partial Module modGoogle
    ''' <summary>
    ''' Writes one Placemark holding a tessellated two-point LineString. ErrMsg comes back empty on
    ''' success, including when nothing is written. It holds Err.Description if a write fails, and a
    ''' placemark cut off by the failure stays in the file. The style name gets a "#" prefix here,
    ''' while GoogleStartLineString writes its style verbatim.
    ''' </summary>
    Public Sub GooglePlotLine(ByVal F As Short, ByVal strName As String,
            ByVal Lat1 As Double, ByVal Lon1 As Double, ByVal Lat2 As Double, ByVal Lon2 As Double,
            ByVal strLineStyle As String, ByRef ErrMsg As String, Optional ByVal blnLabelLine As Boolean = False)
        On Error GoTo L0

        ' And does not short-circuit, so all four values are tested. A coordinate of exactly zero
        ' in any of them skips the whole placemark without setting an error.
        If Lat1 <> 0 And Lon1 <> 0 And Lat2 <> 0 And Lon2 <> 0 Then
            PrintLine(F, "  <Placemark>")
            PrintLine(F, "    <name>" & strName & "</name>")
            PrintLine(F, "    <styleUrl>#" & strLineStyle & "</styleUrl>")
            PrintLine(F, "    <LineString>")
            PrintLine(F, "      <tessellate>1</tessellate>")
            PrintLine(F, "      <coordinates>")
            ' KML expects longitude before latitude, and no altitude is written. The invariant
            ' culture keeps "." as the decimal separator and "," free as the field separator on
            ' any locale.
            PrintLine(F, "        " & Lon1.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & Lat1.ToString(System.Globalization.CultureInfo.InvariantCulture))
            PrintLine(F, "        " & Lon2.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & Lat2.ToString(System.Globalization.CultureInfo.InvariantCulture))
            PrintLine(F, "      </coordinates>")
            PrintLine(F, "    </LineString>")
            PrintLine(F, "  </Placemark>")
        End If

        ErrMsg = ""
        Exit Sub

L0:
        ErrMsg = Err.Description

    End Sub

    ''' <summary>
    ''' Leaves the coordinates element open, so GoogleEndLineString must follow on the same F.
    ''' Unlike GooglePlotLine, any "#" must already be in strLineStyle.
    ''' </summary>
    Public Sub GoogleStartLineString(ByRef F As Short, ByRef strName As String, ByRef strLineStyle As String)

        PrintLine(F, "  <Placemark>")
        PrintLine(F, "    <name>" & strName & "</name>")
        PrintLine(F, "    <styleUrl>" & strLineStyle & "</styleUrl>")
        PrintLine(F, "    <LineString>")
        PrintLine(F, "      <tessellate>1</tessellate>")
        PrintLine(F, "      <coordinates>")

    End Sub

    Public Sub GoogleCoordinate(ByRef F As Short, ByRef Lat As Double, ByRef Lon As Double)

        ' Writes one "lon,lat" vertex per line inside the element opened by GoogleStartLineString.
        PrintLine(F, "        " & Lon.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & Lat.ToString(System.Globalization.CultureInfo.InvariantCulture))

    End Sub

    Public Sub GoogleEndLineString(ByRef F As Short)

        ' Closes, in reverse order, the three elements still open from GoogleStartLineString.
        PrintLine(F, "      </coordinates>")
        PrintLine(F, "    </LineString>")
        PrintLine(F, "  </Placemark>")

    End Sub

    ''' <summary>
    ''' Builds one pipe-delimited record per coordinates line found inside a Placemark. Records go
    ''' into arrPidList starting at index 0, which replaces earlier contents. Name and PID come from
    ''' the same placemark, but only if they appear before its coordinates line.
    ''' </summary>
    Public Sub ParseOPUSxml(ByRef arrOPUSXML() As String, ByRef arrPidList() As String)

        '      Line 1:   <?xml version="1.0" encoding="UTF-8"?>
        '                <coordinates>-111.03677654266,39.8207715323,0</coordinates>
        '      Line N-1: </coordinates>
        '      Line N:   </Placemark>
        'where N = (# of points) + 7

        Dim n As Integer, s As String = ""
        Dim lon As Double, lat As Double, pid As String = "", desig As String = ""
        Dim LatS As String = "", LonS As String = "", arrCoor() As String, nptList As Integer

        For n = LBound(arrOPUSXML) To UBound(arrOPUSXML)
            s = Trim(arrOPUSXML(n))
            If s = "<Placemark>" Then
                ' Reset per placemark so a missing name or PID never carries over from the
                ' previous point.
                desig = "" : pid = "" : lat = 0 : lon = 0
                ' The inner loop moves n itself, so the outer For resumes after the closing tag.
                ' Without a "</Placemark>" line, n runs past the array end and raises an error,
                ' because no handler is set here.
                Do While s <> "</Placemark>"
                    n = n + 1
                    s = Trim(arrOPUSXML(n))

                    Select Case GetTag(s)

                        Case "name"
                            ' Mid from position 7 drops "<name>", and the cut at the first "<"
                            ' drops the closing tag. For example, "<name>ab12</name>" becomes
                            ' "AB12". Anything from an "&" onward, such as an escaped entity, is
                            ' also dropped.
                            desig = Mid(s, 7)
                            desig = UCase(Left(desig, InStr(1, desig, "<") - 1))
                            If InStr(1, desig, "&") > 0 Then desig = Left(desig, InStr(1, desig, "&") - 1)

                        Case "styleUrl"

                        Case "description"
                            ' Takes exactly six characters after "PID=". If the marker is absent,
                            ' pid stays empty.
                            If InStr(1, s, "PID=") > 0 Then pid = Mid(s, InStr(1, s, "PID=") + 4, 6)

                        Case "coordinates"
                            s = Mid(s, 14) '14 = len("<coordinates>") + 1
                            ' arrCoor(0) is longitude and arrCoor(1) is latitude. Any altitude
                            ' field is ignored.
                            arrCoor = Split(s, ",")
                            lat = Val(arrCoor(1))
                            ' The first "." in the DegToDMS output marks the end of the degree
                            ' digits, and the degrees are left-padded with zeros to two digits.
                            ' Then four characters after the dot, a ".", two more characters and
                            ' "..." are kept. A latitude of exactly 0 takes the S branch. If the
                            ' dot falls at position 4 or later, LatS is left as DegToDMS returned
                            ' it.
                            If lat > 0 Then
                                DegToDMS(lat, LatS, 1, 5, False, False)
                                Select Case InStr(1, LatS, ".")
                                    Case 1 : LatS = "N00" & Mid(LatS, 2, 4) & "." & Mid(LatS, 6, 2) & "..."
                                    Case 2 : LatS = "N0" & Left(LatS, 1) & Mid(LatS, 3, 4) & "." & Mid(LatS, 7, 2) & "..."
                                    Case 3 : LatS = "N" & Left(LatS, 2) & Mid(LatS, 4, 4) & "." & Mid(LatS, 8, 2) & "..."
                                End Select
                            Else
                                DegToDMS(-lat, LatS, 1, 5, False, False)
                                Select Case InStr(1, LatS, ".")
                                    Case 1 : LatS = "S00" & Mid(LatS, 2, 4) & "." & Mid(LatS, 6, 2) & "..."
                                    Case 2 : LatS = "S0" & Left(LatS, 1) & Mid(LatS, 3, 4) & "." & Mid(LatS, 7, 2) & "..."
                                    Case 3 : LatS = "S" & Left(LatS, 2) & Mid(LatS, 4, 4) & "." & Mid(LatS, 8, 2) & "..."
                                End Select
                            End If
                            ' Negation makes western longitudes positive, and eastern ones wrap by
                            ' 360. For example, -111.03 becomes 111.03, and 10.0 becomes -10.0 and
                            ' then 350.0.
                            lon = Val(arrCoor(0)) * -1 'need to pass negative longitude
                            If lon < 0 Then lon = lon + 360
                            DegToDMS(lon, LonS, 1, 2, True, False)
                            ' Spaces become zeros so the fixed positions below line up. Character
                            ' 4 of LonS is skipped, and characters 5-8 and 9-10 are kept around a
                            ' ".".
                            LonS = Replace(LonS, " ", "0")
                            LonS = "W" & Left(LonS, 3) & Mid(LonS, 5, 4) & "." & Mid(LonS, 9, 2) & "..."

                            ReDim Preserve arrPidList(nptList) ' MODE 1: (internal use only - Melvolio Survey file)
                            ' The fixed field layout is written even when pid or desig is empty.
                            arrPidList(nptList) = "|....|" & pid & "|....|......|6 .|           |" & LatS & "|" & LonS & "|....| |" & desig
                            nptList = nptList + 1

                    End Select

                Loop

            End If
        Next

    End Sub

    ''' <summary>
    ''' Finds the first placemark whose trimmed name equals SSN and reads the line five below it as
    ''' a space-separated list of "lon,lat" tokens. arrLatLon is overwritten with one record per
    ''' point: latitude, longitude and a code. The code is J for the first point, M for the last one
    ''' before the final element, and B for the rest. Only the first matching placemark is used.
    ''' </summary>
    Public Sub ParsePolyLineKml(ByRef SSN As Short, ByRef arrPLineKml() As String, ByRef arrLatLon() As String)

        'Not to be confused with GooglePlotPolyLine.

        '  <Placemark> 
        '    <name>1234</name> 
        '    <styleUrl>#Centerline</styleUrl>  
        '    <LineString> 
        '      <coordinates> -112.d0,40.d0 -112.d0,44.d0 </coordinates> 
        '    </LineString> 
        '  </Placemark> 

        Dim n As Integer, s As String
        Dim i As Short, iPos As Short, arrM() As String
        Dim Lon As Double, Lat As Double, LatS As String = " ", LonS As String = " "

        For n = LBound(arrPLineKml) To UBound(arrPLineKml)
            s = Replace(arrPLineKml(n), vbTab, "")
            s = Trim(s)
            If s = "<name>" & SSN.ToString & "</name>" Then
                s = Trim(arrPLineKml(n + 5))
                ' The last element is treated as a trailing blank and skipped by the loop. For
                ' example, "-112.0,40.0 -112.0,44.0 " splits into three elements, and the third is
                ' "".
                arrLatLon = Split(s, " ")

                For i = LBound(arrLatLon) To UBound(arrLatLon) - 1
                    arrM = Split(arrLatLon(i), ",")
                    ' Tokens without a comma are left in the array unchanged.
                    If UBound(arrM) > 0 Then

                        Lat = Val(arrM(1))
                        Lon = Val(arrM(0))

                        ' West longitudes become positive and east ones become 360 minus the
                        ' value. For example, -112 gives 112, 10 gives 350, and 0 gives 360.
                        If Lon < 0 Then Lon = -Lon Else Lon = 360 - Lon

                        DegToDMS(Lat, LatS, 3, 1, False, False)
                        ' A "-" at position 2 means a one-digit degree field, padded to two.
                        ' Longitude is padded to three digits: "00" for one digit and "0" for two.
                        iPos = InStr(1, LatS, "-")
                        If iPos = 2 Then LatS = "0" & LatS

                        DegToDMS(Lon, LonS, 3, 1, False, False)
                        iPos = InStr(1, LonS, "-")
                        If iPos = 2 Then LonS = "00" & LonS Else If iPos = 3 Then LonS = "0" & LonS

                        arrLatLon(i) = LatS & " " & LonS & " "
                        If i = LBound(arrLatLon) Then
                            arrLatLon(i) = arrLatLon(i) & "J"
                        Else
                            If i = UBound(arrLatLon) - 1 Then
                                arrLatLon(i) = arrLatLon(i) & "M"
                            Else
                                arrLatLon(i) = arrLatLon(i) & "B"
                            End If
                        End If

                    End If
                Next
                ' Clears the trailing element that the loop above skipped.
                arrLatLon(UBound(arrLatLon)) = ""

                Exit For

            End If
        Next

    End Sub

    ''' <summary>
    ''' Makes two passes over the route KML. The first finds "&lt;name&gt;Route&lt;/name&gt;", reads
    ''' the coordinate list four lines below it, and builds J/B/M point records like
    ''' ParsePolyLineKml. Here, though, the last element itself gets M after duplicates and blanks
    ''' are removed. The second pass confirms that the file belongs to Desig and attaches street
    ''' names from direction placemarks to matching points. ErrMsg is set only when the second pass
    ''' finds no confirming line.
    ''' </summary>
    Public Sub ParseGoogleRoute(ByRef Desig As String, ByRef arrGoogleRtKml() As String, ByRef arrLatLon() As String, ByRef ErrMsg As String)

        'Directions
        'Each | on new line

        '<Placemark id="1.3.1">
        '	<name>&quot;Untitled Placemark&quot; to &quot;Test 1&quot;</name>
        '	<LineString>
        '		<coordinates>
        '			-112.051406784275,40.0237500976767,0.000000 
        '			-112.050738289263,40.0228597571708,0.000000 
        '			-112.139665525631,40.3235228112929,0.000000
        '		</coordinates>
        '	</LineString>
        '</Placemark>

        '    <Placemark id="1.3.2">
        '        <name>HEAD NORTHEAST ON <b>MARION AVE</b> TOWARD <b>S MARION DR</b> (155 ft)</name>
        '        <Point id="1.34.7">
        '            <coordinates>-112.051653247365,40.0228177190612,0.000000</coordinates>
        '        </Point>
        '        <Point id="1.34.5">
        '            <coordinates>-112.051045381491,40.0229572421166,0.000000</coordinates>
        '        </Point>
        '    </Placemark>

        Dim arrM() As String, g As Boolean
        Dim i As Short, LonDeg As Short
        Dim n As Integer, s As String = "", dblLat As Double, dblLon As Double
        Dim LatS As String = "", LonS As String = "", Direction As String = "", DirectionPrev As String = ""

        ErrMsg = ""

        ReDim arrM(0)

        For n = LBound(arrGoogleRtKml) To UBound(arrGoogleRtKml)
            s = Replace(arrGoogleRtKml(n), vbTab, "")
            s = Trim(s)
            If s = "<name>Route</name>" Then
                s = Trim(arrGoogleRtKml(n + 4))
                s = Replace(s, vbTab, "")
                arrLatLon = Split(s, " ")
                ' Duplicates and blanks are removed before labelling, so the J and M codes land on
                ' real points at the ends of what remains.
                RemDupsAndBlanksInArray(arrLatLon, False, False)
                For i = LBound(arrLatLon) To UBound(arrLatLon)
                    arrM = Split(arrLatLon(i), ",")
                    If UBound(arrM) > 0 Then
                        dblLat = Val(arrM(1))
                        dblLon = Val(arrM(0))
                        If dblLon < 0 Then dblLon = -dblLon Else dblLon = 360 - dblLon
                        DegToDMS(dblLat, LatS, 3, 1, False, False)
                        ' LonDeg is reused here as the position of the "-" in LatS, not as a
                        ' degree value.
                        LonDeg = InStr(1, LatS, "-")
                        If LonDeg = 2 Then LatS = "0" & LatS
                        DegToDMS(dblLon, LonS, 3, 1, False, False)
                        LonDeg = InStr(1, LonS, "-")
                        If LonDeg = 2 Then LonS = "00" & LonS Else If LonDeg = 3 Then LonS = "0" & LonS
                        arrLatLon(i) = LatS & " " & LonS & " "

                        If i = LBound(arrLatLon) Then
                            arrLatLon(i) = arrLatLon(i) & "J"
                        Else
                            If i = UBound(arrLatLon) Then
                                arrLatLon(i) = arrLatLon(i) & "M"
                            Else
                                arrLatLon(i) = arrLatLon(i) & "B"
                            End If
                        End If

                        'Remove any duplicates -- never leave any
                        If i > LBound(arrLatLon) Then
                            ' Equal neighbours blank the earlier one. Because the J, B and M codes
                            ' are part of the record, a point only matches a neighbour carrying
                            ' the same code.
                            If arrLatLon(i) = arrLatLon(i - 1) Then arrLatLon(i - 1) = ""
                        End If
                    End If
                Next
                Exit For
            End If
        Next

        For n = LBound(arrGoogleRtKml) To UBound(arrGoogleRtKml)
            s = Replace(arrGoogleRtKml(n), vbTab, "")
            s = Trim(s)
            ' Any of three forms sets g: either destination-name form ending in Desig, or any line
            ' containing "results".
            If s = "<name>&quot;Untitled Placemark&quot; to &quot;" & Desig & "&quot;</name>" Then
                g = True
            Else
                '<name>(Untitled Placemark) to: (1.3)</name>
                If InStr(1, s, "(Untitled Placemark) to:") > 0 And InStr(1, s, "(" & Desig & ")</name") > 0 Then
                    g = True
                Else
                    If InStr(1, s, "results") > 0 Then
                        g = True
                    Else
                        '<Placemark id="1.3.2">
                        If InStr(1, s, "<Placemark id=""1.3.2") > 0 Then
                            s = arrGoogleRtKml(n + 1)
                            s = Replace(s, vbTab, "")
                            s = Replace(s, "<name>", "")
                            Direction = UCase(Replace(s, "</name>", ""))
                            Direction = Replace(Direction, "HEAD NORTH ON ", "")
                            Direction = Replace(Direction, "HEAD NORTHEAST ON ", "")
                            Direction = Replace(Direction, "HEAD NORTHWEST ON ", "")
                            Direction = Replace(Direction, "HEAD SOUTH ON ", "")
                            Direction = Replace(Direction, "HEAD SOUTHEAST ON ", "")
                            Direction = Replace(Direction, "HEAD SOUTHWEST ON ", "")
                            Direction = Replace(Direction, "HEAD EAST ON ", "")
                            Direction = Replace(Direction, "HEAD WEST ON ", "")
                            ' Left keeps text up to and including the space before the phrase. For
                            ' example, "MARION AVE TOWARD S MARION DR" gives "MARION AVE ", with
                            ' the trailing space.
                            If InStr(1, Direction, " TOWARD ") > 0 Then Direction = Left(Direction, InStr(1, Direction, " TOWARD "))
                            If InStr(1, Direction, " CONTINUE TO FOLLOW ") > 0 Then Direction = Left(Direction, InStr(1, Direction, " CONTINUE TO FOLLOW "))
                            If InStr(1, Direction, " DESTINATION ") > 0 Then Direction = Left(Direction, InStr(1, Direction, " DESTINATION "))
                            Direction = Replace(Direction, "TAKE THE 1ST RIGHT ONTO ", "")
                            Direction = Replace(Direction, "TAKE THE 1ST LEFT ONTO ", "")
                            Direction = Replace(Direction, "SLIGHT LEFT AT ", "")
                            Direction = Replace(Direction, "SLIGHT LEFT TO STAY ON ", "")
                            Direction = Replace(Direction, "SLIGHT RIGHT AT ", "")
                            Direction = Replace(Direction, "SLIGHT RIGHT TO STAY ON ", "")
                            Direction = Replace(Direction, "CONTINUE ONTO ", "")
                            Direction = Replace(Direction, "TURN LEFT AT ", "")
                            Direction = Replace(Direction, "TURN LEFT ON ", "")
                            Direction = Replace(Direction, "TURN LEFT ONTO ", "")
                            Direction = Replace(Direction, "TURN LEFT TO STAY ON ", "")
                            Direction = Replace(Direction, "TURN RIGHT AT ", "")
                            Direction = Replace(Direction, "TURN RIGHT ON ", "")
                            Direction = Replace(Direction, "TURN RIGHT ONTO ", "")
                            Direction = Replace(Direction, "TURN RIGHT TO STAY ON ", "")
                            Direction = Replace(Direction, "ARRIVE AT: ", "")
                            Direction = Replace(Direction, "-", " ")
                            ' Longitude and latitude are read from fixed offsets four and five
                            ' lines below the placemark id. Longitude gets the same west-positive
                            ' conversion as the point records, so the two can be compared.
                            s = arrGoogleRtKml(n + 4)
                            s = Replace(s, vbTab, "")
                            s = Replace(s, "<longitude>", "")
                            s = Replace(s, "</longitude>", "")
                            dblLon = Val(s)
                            If dblLon < 0 Then dblLon = -dblLon Else dblLon = 360 - dblLon
                            s = arrGoogleRtKml(n + 5)
                            s = Replace(s, vbTab, "")
                            s = Replace(s, "<latitude>", "")
                            s = Replace(s, "</latitude>", "")
                            dblLat = Val(s)
                            For i = LBound(arrLatLon) To UBound(arrLatLon) - 1
                                ' DMSToDeg converts the fixed-width slices back to degrees:
                                ' characters 1-10 hold latitude and 12-22 hold longitude. Both
                                ' must agree within 0.00002 degrees for a point to match.
                                If Math.Abs(dblLat - DMSToDeg(Left(arrLatLon(i), 10))) <= 0.00002 And Math.Abs(dblLon - DMSToDeg(Mid(arrLatLon(i), 12, 11))) <= 0.00002 Then
                                    If i = LBound(arrLatLon) Then
                                        Direction = Replace(Direction, "/", " AND ")
                                        arrLatLon(i) = Left(arrLatLon(i), 23) & "J " & Direction
                                    Else
                                        If i = UBound(arrLatLon) Then
                                            arrLatLon(i) = Left(arrLatLon(i), 23) & "M "
                                        Else
                                            arrLatLon(i) = Left(arrLatLon(i), 23) & "I " & Direction
                                        End If
                                    End If
                                    ' Cleared after the first match, so later points matching the
                                    ' same step get an empty street name.
                                    Direction = ""
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        Next

        ' When no confirming line is seen, arrLatLon still holds the converted points from the
        ' first pass.
        If Not g Then
            ErrMsg = "Google route not found!"
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Returns the text between the first "&lt;" and the first "&gt;". For example,
    ''' "&lt;/Placemark&gt;" gives "/Placemark", which matches none of the cases in ParseOPUSxml, so
    ''' closing tags fall through.
    ''' </summary>
    Public Function GetTag(ByRef strInput As String) As String
        'This will pull off the first tag from an input string like so:
        '           Input:                           Returns:
        '"<tag a=1 b=2>"                             "tag a=1 b=2"
        '"<latitude>39.1462949448</latitude>"        "latitude"
        '"<coordinates>-111.8579125,40.5030015,0.000000</coordinates>"   "coordinates"

        Dim n1 As Short, n2 As Short

        n1 = InStr(1, strInput, "<")
        n2 = InStr(1, strInput, ">")
        If n1 > 0 And n2 > 1 Then
            GetTag = Mid(strInput, n1 + 1, n2 - n1 - 1)
        Else
            GetTag = ""
        End If

    End Function

    ''' <summary>
    ''' Reads the vertices of the first Polygon from the line five below "&lt;Polygon&gt;". It fills
    ''' arrX with absolute longitudes and arrY with latitudes, and returns their means in dblMnX and
    ''' dblMnY.
    ''' </summary>
    Public Sub GetPolygon(ByRef arrGoogleKml() As String, ByRef arrX() As Double, ByRef arrY() As Double, ByRef dblMnX As Double, ByRef dblMnY As Double, ByRef ErrMsg As String)

        Dim i As Short, n As Integer, arrLonLat() As String, arrXY() As String, s As String = ""
        Dim LonLat As String = ""

        ErrMsg = ""
        ' Erased and zeroed first so that no vertices or means from an earlier call survive when
        ' no polygon is found.
        Erase arrX, arrY
        dblMnX = 0 : dblMnY = 0

        ' Preset to an error and cleared once a "<Polygon>" line is seen. It is cleared even if
        ' the coordinate line has no comma and yields no vertices.
        ErrMsg = "No polygon found!"

        For n = LBound(arrGoogleKml) To UBound(arrGoogleKml)
            s = Replace(arrGoogleKml(n), vbTab, "")
            s = Trim(s)
            If s = "<Polygon>" Then
                LonLat = Trim(arrGoogleKml(n + 5))
                LonLat = Replace(LonLat, vbTab, "")
                If InStr(LonLat, ",") > 0 Then
                    arrLonLat = Split(LonLat, " ")
                    ' Split element 0 is never read. The arrays are filled from index 1, so index
                    ' 0 stays at zero.
                    For i = 1 To UBound(arrLonLat)
                        arrXY = Split(arrLonLat(i), ",")
                        If UBound(arrXY) > 0 Then
                            ReDim Preserve arrX(i), arrY(i)
                            ' Longitude is made positive by absolute value, with no 360 wrap as in
                            ' the other parsers.
                            arrX(i) = Val(arrXY(0)) : If arrX(i) < 0 Then arrX(i) = -arrX(i)
                            arrY(i) = Val(arrXY(1))
                            dblMnX = dblMnX + arrX(i)
                            dblMnY = dblMnY + arrY(i)
                        End If
                    Next
                    ' Dividing by UBound averages indexes 1 to UBound. For example, three valid
                    ' vertices give a divisor of 3. The check skips the division when nothing
                    ' positive was summed.
                    If dblMnX > 0 Then
                        dblMnX = dblMnX / UBound(arrX)
                        dblMnY = dblMnY / UBound(arrY)
                    End If
                End If
                ErrMsg = "" 'found a polygon
                Exit For
            End If
        Next

    End Sub

End Module
