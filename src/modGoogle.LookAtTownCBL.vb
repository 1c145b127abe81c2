' Writes Google Earth KML fragments to a file number the caller has already opened: a LookAt
' camera view, a placemark for a town given as degree-minute-second strings with hemisphere
' letters, and a placemark for a CBL that links to an anchor in a local dsdata.htm. Every number
' is written with the invariant culture, so decimals always use a dot whatever the machine locale.
' On error, GooglePlotTown and GooglePlotCBL both close F; the first reports through ErrMsg and
' the second re-raises the error.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module modGoogle
	
    '==========================================================
    'GOOGLE EARTH SUBROUTINES
    '==========================================================
    Public Sub GoogleLookAt(ByRef F As Integer, ByRef Lat As Double, ByRef Lon As Double, ByRef El As Double, ByRef Heading As Double, ByRef Tilt As Double)
        ' Altitude is written as relative to the ground, and heading and tilt are passed through
        ' unchanged.
        PrintLine(F, "  <LookAt id=""ID"">")
        PrintLine(F, "    <longitude>" & Lon.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</longitude>")
        PrintLine(F, "    <latitude>" & Lat.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</latitude>")
        PrintLine(F, "    <altitudeMode>relativeToGround</altitudeMode>")
        PrintLine(F, "    <altitude>" & El.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</altitude>")
        PrintLine(F, "    <heading>" & Heading.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</heading>")
        PrintLine(F, "    <tilt>" & Tilt.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</tilt>")
        PrintLine(F, "  </LookAt>")
    End Sub
	
    Public Sub GooglePlotTown(ByRef F As Short, ByRef strTownName As String, ByRef strHemi1 As String, ByRef strLat As String, ByRef strHemi2 As String, ByRef strLon As String, ByRef ErrMsg As String)
        Dim LatDeg As Double
        Dim LonDeg As Double
        On Error GoTo ErrHandler
        'Calls: modCalcs.DMSToDeg
        ErrMsg = ""

        ' DMSToDeg returns unsigned magnitudes; the sign is applied below from the hemisphere
        ' letters.
        LatDeg = DMSToDeg(strLat)
        LonDeg = DMSToDeg(strLon)
        'Southern latitudes are negative
        If strHemi1 = "S" Then LatDeg = -LatDeg
        'Change 0-360 longitude to -180 to 180
        If LonDeg > 180 Then
            ' A longitude of 270 becomes 90 and its hemisphere is forced to E, so it stays
            ' positive. Because strHemi2 is ByRef, the caller's variable changes too.
            LonDeg = 360 - LonDeg
            strHemi2 = "E"
        End If
        'Western longitudes negative
        If strHemi2 = "W" Then LonDeg = -LonDeg
        PrintLine(F, "  <Placemark>")
        ' Escape turns characters such as & and < into XML entities so a town name cannot break
        ' the markup.
        PrintLine(F, "    <name>" & System.Security.SecurityElement.Escape(Trim(strTownName)) & "</name>")
        PrintLine(F, "    <styleUrl>#RedDot</styleUrl>")
        PrintLine(F, "    <Point>")
        ' KML lists longitude first, then latitude.
        PrintLine(F, "      <coordinates>" & LonDeg.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & LatDeg.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</coordinates>")
        PrintLine(F, "    </Point>")
        PrintLine(F, "  </Placemark>")
        Exit Sub
ErrHandler: 
        ' Report the error to the caller and close only F.
        ErrMsg = Err.Description
        FileClose(F)
        Exit Sub

    End Sub
	
    Public Sub GooglePlotCBL(ByRef F As Short, ByRef strCBL As String, ByRef strDirName As String, ByRef LatDeg As Double, ByRef LonDeg As Double)
        Dim strText As String = ""
        On Error GoTo ErrHandler

        PrintLine(F, "  <Placemark>")
        PrintLine(F, "    <name>" & Trim(strCBL) & "</name>")
        Print(F, "    <description>")
        PrintLine(F, "      <![CDATA[")
        Print(F, "      <a href=""file:///" & Replace(strDirName, "\", "/") & "/dsdata.htm#" & strCBL)
        PrintLine(F, """>" & strCBL & "</a></font>]]>")
        PrintLine(F, "    </description>")
        PrintLine(F, "    <styleUrl>#RedStar</styleUrl>")
        PrintLine(F, "    <Point>")
        ' LonDeg is negated, so an input of 75.5 is written as -75.5.
        PrintLine(F, "      <coordinates>" & (-LonDeg).ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & LatDeg.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</coordinates>")
        PrintLine(F, "    </Point>")
        PrintLine(F, "  </Placemark>")
        Exit Sub
ErrHandler: 
        strText = Err.Description
        ' The number and text are captured before FileClose so the re-raised error carries the
        ' original values.
        Dim lngErrNum As Integer = Err.Number
        FileClose(F)
        Err.Raise(lngErrNum, , strText)
        Exit Sub

    End Sub

End Module
