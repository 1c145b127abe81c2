' Writes one KML Placemark for a survey mark to file number F, using the legacy Print/PrintLine
' calls, so the caller must already have opened F and must write the enclosing KML document; the
' styles named in styleUrl are not defined here. Latitude and longitude arrive as DMS strings and
' are converted to signed decimal degrees, shifted by the global arc-second offsets. The HTML
' description inside CDATA depends on strSource (Web, Local or Both), and BaseUrl link lists are
' added when isValidPID accepts the PID. The icon style comes from the horizontal order, vertical
' order, condition and mark type codes. A runtime error stops output and returns its text in
' ErrMsg, which the caller should test.
Option Strict Off
Option Explicit On

Partial Module modGoogle
    ''' <summary>
    ''' Every parameter is ByRef, so strHemi2 and the cleaned text fields are changed in the
    ''' caller's variables as well. ImgSrc is read from index 1 upward. The Web path reads fixed
    ''' indices 1 to 5, so the array needs an upper bound of at least 5 there.
    ''' </summary>
    Public Sub GooglePlacePt _
        (ByRef F As Integer, ByRef strLabel As String, ByRef strPID As String, ByRef strDesig As String, _
        ByRef strHemi1 As String, ByRef strLat As String, ByRef strHemi2 As String, _
        ByRef strLon As String, ByRef strElMt As String, ByRef strHOrder As String, _
        ByRef strVOrder As String, ByRef strVSource As String, ByRef strSource As String, _
        ByRef PointID As String, ByRef ImgSrc() As String, ByRef strMkType As String, _
        ByRef strSetting As String, ByRef strStamp As String, ByRef strStabil As String, _
        ByRef strCond As String, ByRef strProjects As String, ByRef strDirName As String, _
        ByRef strVMNum As String, ByRef ErrMsg As String _
        )

        Dim strLabel2 As String = "", strLatLng As String = "", strLatLng2 As String = ""
        Dim dblLatRad As Double, dblLonRad As Double, intLoop As Short, _
            dblLonDeg As Double, dblLatDeg As Double, intLength As Short
        ' Once this handler is active, any error jumps to ErrorHandler. Anything already printed
        ' to F stays in the file, and the caller learns of the failure only through ErrMsg.
        On Error GoTo ErrorHandler
        ErrMsg = ""
        'Remove < and > and &  and & so File is not corrupted.
        strLabel2 = Replace(strLabel, "<", "")
        strLabel2 = Replace(strLabel2, ">", "")
        strLabel2 = " " & Replace(strLabel2, "&", "")
        dblLatRad = DMSToRad(strLat)
        strLatLng = " (" & Fmt(DMSToDeg(strLat), "##.000000") & ", " 'Used if dup name
        strLatLng2 = Fmt(DMSToDeg(strLon), "-###.000000") & ")" 'Used if dup name
        intLength = Len(strLat) - InStr(6, strLat, ".", CompareMethod.Binary)
        If intLength = 6 Then intLength = 0
        dblLonRad = DMSToRad(strLon)
        If ErrMsg <> "" Then Exit Sub
        ' The shift is given in arc seconds and divided by 3600 to get degrees. Example:
        ' gblLatShift "1.8" adds 0.0005°. It is added before the sign flip, so for a southern or
        ' western point it moves the magnitude, not the signed value.
        dblLatDeg = RadToDeg(dblLatRad) + Val(gblLatShift) / 3600.0#
        'Adjust for latitude hemisphere
        If strHemi1 = "S" Then dblLatDeg = -dblLatDeg
        dblLonDeg = RadToDeg(dblLonRad) + Val(gblLonShift) / 3600.0#
        'Adjust for longitude hemisphere
        If strHemi2 = "W" Then dblLonDeg = -dblLonDeg

        ' After negation, a western longitude past -180 is wrapped into the eastern range.
        ' Example: 181° W gives -181, which becomes 179. strHemi2 is set to "E" in the caller's
        ' variable too.
        If dblLonDeg < -180.0# Then
            dblLonDeg = dblLonDeg + 360.0#
            strHemi2 = "E"
        End If
        ' A point at exactly 0,0 is taken as having no position and is skipped. No Placemark is
        ' written at all, and ErrMsg stays empty.
        If dblLatDeg = 0.0# And dblLonDeg = 0.0# Then Exit Sub

        ' Each descriptive field is passed through RemNull and trimmed before the empty-string
        ' tests below. Because the fields are ByRef, the caller's strings are replaced by these
        ' cleaned values.
        strDesig = Trim(RemNull(strDesig))
        strMkType = Trim(RemNull(strMkType))
        strSetting = Trim(RemNull(strSetting))
        strStamp = Trim(RemNull(strStamp))
        strStabil = Trim(RemNull(strStabil))
        strCond = Trim(RemNull(strCond))
        strVOrder = Trim(RemNull(strVOrder))
        strVSource = Trim(RemNull(strVSource))
        strVMNum = Trim(RemNull(strVMNum))
        strProjects = Trim(RemNull(strProjects))
        PrintLine(F, "  <Placemark>")
        PrintLine(F, "    <styleUrl>" & "#" & "LabelScale</styleUrl>")

        PrintLine(F, "    <name>" & Trim(RemNull(strLabel2)) & "</name>")
        ' A description is written only for a non-blank label. An unlabeled point still gets its
        ' name, style and coordinates.
        If Trim(strLabel2) <> "" Then
            ' Web output needs a non-blank PID. A Web point with an empty PID matches neither this
            ' branch nor the Local or Both branches, so it gets no description.
            If strSource = "Web" And Trim(strPID) <> "" Then
                PrintLine(F, "    <description>")
                PrintLine(F, "      <" & "![CDATA[")
                PrintLine(F, "      <" & "p><font face=" & Chr(34) & "Courier New" & Chr(34) & "><b>" & "PID - " & strPID & "</p>")
                Print(F, "      <p>" & "Lat: " & strLat & "<br>" & "Lon: " & strLon & "<br>" & strLatLng & strLatLng2 & "</br>")
                If Trim(RemNull(strElMt)) <> "" Then Print(F, "El(M): " & strElMt & "<br>")
                ' Only the listed horizontal order codes are shown. Any other code is left out of
                ' the text but still affects the style chosen later.
                Select Case strHOrder
                    Case "0", "1", "2", "3", "4", "A", "B" : Print(F, "Horz Order: " & strHOrder & "<br>")
                End Select
                ' Unlike the Both branch, Web shows the vertical order only for these codes.
                Select Case strVOrder
                    Case "1", "2", "3", "h", "p" : Print(F, "Vert Order: " & strVOrder & "<br>")
                End Select
                If strVSource <> "" Then Print(F, "El Source: " & strVSource & "<br>")
                If strMkType <> "" Then Print(F, "Mark Type: " & strMkType & "<br>")
                If strSetting <> "" Then Print(F, "Setting: " & strSetting & "<br>")
                If strStamp <> "" Then Print(F, "Stamping: " & strStamp & "<br>")
                ' The Web branch also hides a stability value of ".", which the Both branch
                ' prints.
                If strStabil <> "" And strStabil <> "." Then Print(F, "Stability: " & strStabil & "<br>")
                If strCond <> "" Then Print(F, "Cond: " & strCond & "<br>")
                If strVMNum <> "" Then Print(F, "VMNum: " & strVMNum & "<br>")
                If strProjects <> "" Then
                    PrintLine(F, "Projects: " & strProjects)
                End If
                PrintLine(F, "</b></p>")

                ' Web uses a fixed range of five image slots, while Local uses UBound. Empty
                ' entries produce no img element.
                For intLoop = 1 To 5
                    If ImgSrc(intLoop) <> "" Then
                        PrintLine(F, "      <" & "p>")
                        PrintLine(F, "      <" & "img src=" & Chr(34) & ImgSrc(intLoop) & Chr(34) & " /></p>")
                    End If
                Next
                '* Write hyperlinks to database reports for PID
                If isValidPID(strPID) Then
                    PrintLine(F, "      <p>NGS IDB:")
                    PrintLine(F, "      <br>")
                    Print(F, "      <a href=" & Chr(34) & BaseUrl & "/cgi-bin/ds_mark.prl?PidBox=")
                    PrintLine(F, strPID & Chr(34) & "  >" & "DATASHEET</a>")
                    PrintLine(F, "      <br>")
                    ' Extra links depend on the horizontal order. Code "0" gets the GPS project
                    ' sources. Codes "1" to "3" get triangulation (DIR+DIST) sources. Both cases
                    ' also get the accuracies link.
                    Select Case strHOrder
                        Case "0" : Print(F, "      <a href=" & Chr(34) & BaseUrl & "/cgi-bin/lna_ret.prl?PID=")
                            PrintLine(F, strPID & Chr(34) & "  >" & "ACCURACIES</a>")
                            PrintLine(F, "      <br>")
                            Print(F, "      <a href=" & Chr(34))
                            Print(F, BaseUrl & "/retrieveMarkData/mark_sources?pid=")
                            PrintLine(F, strPID & "&title=GPS" & Chr(34) & "  >GPS PROJECTS</a>")
                            PrintLine(F, "      <br>")
                        Case "1", "2", "3"
                            Print(F, "      <a href=" & Chr(34) & BaseUrl & "/cgi-bin/lna_ret.prl?PID=")
                            PrintLine(F, strPID & Chr(34) & "  >" & "ACCURACIES</a>")
                            PrintLine(F, "      <br>")
                            Print(F, "      <a href=" & Chr(34))
                            Print(F, BaseUrl & "/retrieveMarkData/mark_sources?pid=")
                            PrintLine(F, strPID & "&title=DIR+DIST" & Chr(34) & "  >TRIANGULATION PROJECTS</a>")
                            PrintLine(F, "      <br>")
                    End Select
                    ' Leveling project links are added only for vertical orders "1" and "2".
                    Select Case strVOrder
                        Case "1", "2"
                            Print(F, "      <a href=" & Chr(34))
                            Print(F, BaseUrl & "/retrieveMarkData/mark_sources?pid=")
                            PrintLine(F, strPID & "&title=LEVEL" & Chr(34) & "  >LEVELING PROJECTS</a>")
                            PrintLine(F, "      <br>")
                    End Select
                    Print(F, "      <a href=" & Chr(34) & BaseUrl & "/neighbors41/discreps?PIDS=")
                    PrintLine(F, strPID & Chr(34) & "  >" & "MARK DATA</a>")
                    PrintLine(F, "      <br>")
                    Print(F, "      <a href=" & Chr(34) & BaseUrl & "/piddesc/getdesc?PID=")
                    PrintLine(F, strPID & Chr(34) & "  >" & "DESCRIPTION</a>")
                    PrintLine(F, "      <br>")
                    Print(F, "      <a href=" & Chr(34) & BaseUrl & "/cgi-bin/get_image.prl?PROCESSING=list&PID=")
                    PrintLine(F, strPID & Chr(34) & "  >" & "PHOTOS</a></p>")
                    PrintLine(F, "      <br>")
                    Print(F, "      <a href=" & Chr(34) & BaseUrl & "/neighbors41/multi_neighbors?Lat=")
                    PrintLine(F, strLat & "&Lon=" & strLon & Chr(34) & "  >" & "NEIGHBORS</a></p>")

                    PrintLine(F, "      <p>OPUS SHARED:")
                    PrintLine(F, "      <br>")
                    ' This link uses a fixed host instead of BaseUrl.
                    Print(F, "      <a href=" & Chr(34) & "https://www.ngs.noaa.gov/OPUS/getDatasheet.jsp?PID=")
                    PrintLine(F, strPID & Chr(34) & "  >" & "SOLUTION</a></p>")


                End If
                ' The OPUS and gravity links depend only on strHOrder "6" or "7", not on
                ' isValidPID. They are written for any Web point that reached this branch.
                If strHOrder = "6" Then
                    PrintLine(F, "      <p>OPUS:")
                    PrintLine(F, "      <br>")
                    Print(F, "      <a href=" & Chr(34) & BaseUrl & "/OPUS/getDatasheet.jsp?PID=")
                    PrintLine(F, strPID & Chr(34) & "  >" & "SHARED SOLUTION</a></p>")
                Else
                    If strHOrder = "7" Then
                        PrintLine(F, "      <p>OBS GRAVITY:")
                        PrintLine(F, "      <br>")
                        Print(F, "      <a href=" & Chr(34) & BaseUrl & "/retrieveMarkData/get_gravity?pid=")
                        PrintLine(F, strPID & Chr(34) & "  >" & "OBS GRAVITY DATA</a></p>")
                    End If
                End If
                ' A comma in strVMNum means two station numbers, and a link is written for each
                ' one.
                If strVMNum <> "" And isValidPID(strPID) Then
                    PrintLine(F, "      <p>")
                    PrintLine(F, "      <p>CO-OPS:")
                    PrintLine(F, "      <br>")
                    ' One number: the whole of strVMNum goes into the VM parameter.
                    If InStr(1, strVMNum, ",") = 0 Then
                        Print(F, "      <a href=" & Chr(34) & BaseUrl & "/COOPS_Station/main.jsp?PID=")
                        Print(F, strPID & "&VM=" & strVMNum)
                        PrintLine(F, Chr(34) & "  >" & "TIDE/WATER LEVEL DATA</a></p>")
                    Else
                        Print(F, "      <a href=" & Chr(34) & BaseUrl & "/COOPS_Station/main.jsp?PID=")
                        ' The first number is the text before the comma.
                        Print(F, strPID & "&VM=" & Left(strVMNum, InStr(1, strVMNum, ",") - 1))
                        Print(F, Chr(34) & "  >" & "WATER LEVEL DATA - " & Left(strVMNum, InStr(1, strVMNum, ",") - 1))
                        Print(F, "      <a href=" & Chr(34) & BaseUrl & "/COOPS_Station/main.jsp?PID=")
                        ' The second number starts two characters after the comma, which assumes a
                        ' ", " separator. Example: "8594900, 8635750" gives "8594900" and then
                        ' "8635750".
                        Print(F, strPID & "&VM=" & Mid(strVMNum, InStr(1, strVMNum, ",") + 2))
                        Print(F, Chr(34) & "  >" & "WATER LEVEL DATA - " & Mid(strVMNum, InStr(1, strVMNum, ",") + 2))
                    End If
                    PrintLine(F, "</a></p>")
                End If
                '* End of writing hyperlinks to database reports for PID
                PrintLine(F, "    ]]>")
                PrintLine(F, "    </description>")
            Else
                ' Local output links to an anchor named PointID in dsdata.htm, held in the local
                ' directory strDirName.
                If strSource = "Local" Then
                    Print(F, "    <description>")
                    PrintLine(F, "      <" & "![CDATA[")
                    If strPID <> "" Then
                        PrintLine(F, "      <" & "p><font face=" & Chr(34) & "Courier New" & Chr(34) & "><b>" & "PID - " & strPID & "</p>")
                    End If
                    PrintLine(F, "      <" & "p>" & "Lat: " & strLat & "<br>" & "Lon: " & strLon & "<br>" & strLatLng & strLatLng2 & "</b></p>")
                    ' The loop starts at 1, so ImgSrc(0) is never written.
                    For intLoop = 1 To UBound(ImgSrc)
                        If ImgSrc(intLoop) <> "" Then
                            PrintLine(F, "      <" & "p>")
                            PrintLine(F, "      <" & "img src=" & Chr(34) & ImgSrc(intLoop) & Chr(34) & " /></p>")
                        End If
                    Next
                    Print(F, "      <a href=" & Chr(34) & "file:///" & Replace(strDirName, "\", "/") & "dsdata.htm#" & PointID)
                    PrintLine(F, Chr(34) & ">" & PointID & "</a></font>]]>")
                    PrintLine(F, "    </description>")
                Else
                    ' Both combines the Web attribute list with a shorter link list. The vertical
                    ' order is shown whenever it is non-empty, and no order-specific, OPUS or
                    ' CO-OPS links are added.
                    If strSource = "Both" Then
                        PrintLine(F, "    <description>")
                        PrintLine(F, "      <" & "![CDATA[")
                        If Trim(RemNull(strPID)) <> "" Then
                            PrintLine(F, "      <" & "p><font face=" & Chr(34) & "Courier New" & Chr(34) & "><b>" & "PID - " & strPID & "</p>")
                        End If
                        Print(F, "      <p>" & "Lat: " & strLat & "<br>" & "Lon: " & strLon & "<br>" & strLatLng & strLatLng2 & "</br>")
                        If Trim(RemNull(strElMt)) <> "" Then Print(F, "El(M): " & strElMt & "<br>")
                        Select Case strHOrder
                            Case "0", "1", "2", "3", "4", "A", "B" : Print(F, "Horz Order: " & strHOrder & "<br>")
                        End Select
                        If strVOrder <> "" Then Print(F, "Vert Order: " & strVOrder & "<br>")
                        If strVSource <> "" Then Print(F, "El Source: " & strVSource & "<br>")
                        If strMkType <> "" Then Print(F, "Mark Type: " & strMkType & "<br>")
                        If strSetting <> "" Then Print(F, "Setting: " & strSetting & "<br>")
                        If strStamp <> "" Then Print(F, "Stamping: " & strStamp & "<br>")
                        If strStabil <> "" Then Print(F, "Stability: " & strStabil & "<br>")
                        If strCond <> "" Then Print(F, "Cond: " & strCond & "<br>")
                        If strVMNum <> "" Then Print(F, "VMNum: " & strVMNum & "<br>")
                        If strProjects <> "" Then PrintLine(F, "Projects: " & strProjects)
                        PrintLine(F, "</b></p>")
                        '* Write hyperlinks to database reports for PID
                        If isValidPID(strPID) Then
                            PrintLine(F, "      <p>NGS IDB:")
                            PrintLine(F, "      <br>")
                            Print(F, "      <a href=" & Chr(34) & BaseUrl & "/cgi-bin/ds_mark.prl?PidBox=")
                            PrintLine(F, strPID & Chr(34) & "  >" & "DATASHEET</a>")
                            PrintLine(F, "      <br>")
                            Print(F, "      <a href=" & Chr(34) & BaseUrl & "/neighbors41/discreps?PIDS=")
                            PrintLine(F, strPID & Chr(34) & "  >" & "MARK DATA</a>")
                            PrintLine(F, "      <br>")
                            Print(F, "      <a href=" & Chr(34) & BaseUrl & "/piddesc/getdesc?PID=")
                            PrintLine(F, strPID & Chr(34) & "  >" & "DESCRIPTION</a>")
                            PrintLine(F, "      <br>")
                            Print(F, "      <a href=" & Chr(34) & BaseUrl & "/cgi-bin/get_image.prl?PROCESSING=list&PID=")
                            PrintLine(F, strPID & Chr(34) & "  >" & "PHOTOS</a></p>")
                            PrintLine(F, "      <br>")
                            Print(F, "      <a href=" & Chr(34) & BaseUrl & "/neighbors41/multi_neighbors?Lat=")
                            PrintLine(F, strLat & "&Lon=" & strLon & Chr(34) & "  >" & "NEIGHBORS</a></p>")
                        End If
                        PrintLine(F, "      ]]>")
                        PrintLine(F, "    </description>")
                    End If
                End If
            End If
        End If
        ' The style is chosen from the horizontal order first. Codes not listed here, including
        ' "4" and blank, fall through to the vertical-order rules in Case Else. A condition of "X"
        ' gives RedDot in nearly every case.
        Select Case strHOrder
            Case "A", "S", "0", "N", "B", "1", "2", "3", "5", "6", "7" 'Center of HT order mark symbol on location Style between Level and Geodetic X
                Select Case strHOrder
                    Case "S" 'Geodetic
                        If strCond = "X" Then
                            PrintLine(F, "    <styleUrl>#RedDot</styleUrl>")
                        Else
                            PrintLine(F, "    <styleUrl>#PnkStar</styleUrl>")
                        End If
                    Case "A", "0", "N" 'Pink triangle 1 arc second
                        If strCond = "X" Then
                            PrintLine(F, "    <styleUrl>#RedDot</styleUrl>")
                        Else
                            PrintLine(F, "    <styleUrl>#PnkTri</styleUrl>")
                        End If
                    Case "B" 'Brown triangle 2 arc second
                        If strCond = "X" Then
                            PrintLine(F, "    <styleUrl>#RedDot</styleUrl>")
                        Else
                            PrintLine(F, "    <styleUrl>#BrnTri</styleUrl>")
                        End If
                    Case "1" 'Primary 
                        Select Case strCond
                            Case "N", "Z" 'New or replaced
                                PrintLine(F, "    <styleUrl>#NRBluTri</styleUrl>")
                            Case "X" 'Destroyed
                                PrintLine(F, "    <styleUrl>#RedDot</styleUrl>")
                            Case Else
                                PrintLine(F, "    <styleUrl>#BluTri</styleUrl>")
                        End Select
                    Case "2" 'Secondary
                        Select Case strCond
                            Case "N", "Z" 'New or replaced
                                PrintLine(F, "    <styleUrl>#NRRedTri</styleUrl>")
                            Case "X" 'Destroyed
                                PrintLine(F, "    <styleUrl>#RedDot</styleUrl>")
                            Case Else
                                PrintLine(F, "    <styleUrl>#RedTri</styleUrl>")
                        End Select
                    Case "3" 'Third
                        Select Case strCond
                            Case "N", "Z" 'New or replaced
                                PrintLine(F, "    <styleUrl>#NRBlkTri</styleUrl>")
                            Case "X" 'Destroyed
                                PrintLine(F, "    <styleUrl>#RedDot</styleUrl>")
                            Case Else
                                PrintLine(F, "    <styleUrl>#BlkTri</styleUrl>")
                        End Select
                    ' Level marks are colored by condition. A blank, "G" or "S" condition gives a
                    ' green dot, except that mark type "W" gives red. Any condition code not
                    ' listed gives an orange circle.
                    Case "5" 'Level benchmark circle 1/2 arc second
                        Select Case strCond
                            Case " ", "", "G", "S"
                                If strMkType = "W" Then
                                    PrintLine(F, "    <styleUrl>#" & "RedDot</styleUrl>")
                                Else
                                    PrintLine(F, "    <styleUrl>#" & "GreenDot</styleUrl>")
                                End If
                            Case "P"
                                PrintLine(F, "    <styleUrl>#" & "OrgDot</styleUrl>")
                            Case "N"
                                PrintLine(F, "    <styleUrl>#" & "YelDot</styleUrl>")
                            Case "X", "Z"
                                PrintLine(F, "    <styleUrl>#" & "RedDot</styleUrl>")
                            Case Else
                                PrintLine(F, "    <styleUrl>#OrgCir</styleUrl>")
                        End Select
                    Case "6" 'Vert order and STN group below geodetic depends on mark type.
                        PrintLine(F, "    <styleUrl>#OrgTri</styleUrl>")
                    Case "7"
                        PrintLine(F, "    <styleUrl>#BrnHex</styleUrl>")

                End Select
            Case Else
                ' Horizontal order "4" with no vertical order is drawn like third order (black
                ' triangle). Any other combination reaching here is styled by the vertical order.
                If Trim(strVOrder) = "" And strHOrder = "4" Then 'STN geodetic
                    Select Case strCond
                        Case "N", "Z" 'New or replaced
                            PrintLine(F, "    <styleUrl>#NRBlkTri</styleUrl>")
                        Case "X" 'Destroyed
                            PrintLine(F, "    <styleUrl>#RedDot</styleUrl>")
                        Case Else
                            PrintLine(F, "    <styleUrl>#BlkTri</styleUrl>")
                    End Select
                Else
                    ' Example: strHOrder "4", strVOrder "2", strCond "N" skips the test above
                    ' because the vertical order is present, and selects NRRedSqr here.
                    Select Case strVOrder
                        Case "1"
                            Select Case strCond
                                Case "N", "Z"
                                    PrintLine(F, "    <styleUrl>#" & "NRBluSqr</styleUrl>")
                                Case "X"
                                    PrintLine(F, "    <styleUrl>#" & "RedDot</styleUrl>")
                                Case Else
                                    PrintLine(F, "    <styleUrl>#" & "BluSqr</styleUrl>")
                            End Select
                        Case "2"
                            Select Case strCond
                                Case "N", "Z"
                                    PrintLine(F, "    <styleUrl>#" & "NRRedSqr</styleUrl>")
                                Case "X"
                                    PrintLine(F, "    <styleUrl>#" & "RedDot</styleUrl>")
                                Case Else
                                    PrintLine(F, "    <styleUrl>#" & "RedSqr</styleUrl>")
                            End Select
                        ' Vertical order "h" always gives PnkSqr, whatever the condition.
                        Case "h"
                            PrintLine(F, "    <styleUrl>#" & "PnkSqr</styleUrl>")
                        Case Else 'Non Ellipsoid
                            ' In this fallback, "Z" maps to RedDot together with "X", while every
                            ' other group treats "Z" like "N".
                            Select Case strCond
                                Case "N"
                                    PrintLine(F, "    <styleUrl>#" & "NRBlkSqr</styleUrl>")
                                Case "X", "Z"
                                    PrintLine(F, "    <styleUrl>#" & "RedDot</styleUrl>")
                                Case Else
                                    PrintLine(F, "    <styleUrl>#" & "BlkSqr</styleUrl>")
                            End Select
                    End Select
                End If
        End Select

        PrintLine(F, "    <Point>")
        ' KML coordinates are longitude first, then latitude. InvariantCulture keeps the decimal
        ' point as "." whatever the system locale, e.g. "-77.5,38.25".
        PrintLine(F, "      <coordinates>" & dblLonDeg.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & dblLatDeg.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</coordinates>")
        PrintLine(F, "    </Point>")
        PrintLine(F, "  </Placemark>")
        Exit Sub
ErrorHandler:
        ' Only the error text is returned. The caller must check ErrMsg, because the Placemark may
        ' have been left partly written.
        ErrMsg = Err.Description

    End Sub

End Module
