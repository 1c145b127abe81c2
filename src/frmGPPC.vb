' Converts one survey position between geographic latitude/longitude, grid coordinates (State
' Plane in meters or feet, or UTM) and earth-centred X/Y/Z on a single form, and saves the result
' to the point file named by DesFile. ComputeGPPC runs the forward direction from the latitude and
' longitude boxes. It is re-run whenever a height box, the zone or the unit/projection choice
' changes and a longitude is present. ComputePCGP runs the inverse, from northing/easting and then
' from X/Y/Z when all three are filled. The zone record string from GetZonePar or UTMConst is
' shared by both directions: characters 221-223 hold the units code and 225-226 the projection
' code. The last zone used is kept in the registry settings under "Zone".
#Region "Imports"
Imports System.IO
#End Region

Partial Friend Class frmGPPC


    Private Sub cboDestination_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' Routes a list pick through the same 4-character truncation that runs when the
        ' destination box loses focus.
        cboDestination_Leave(cboDestination, New System.EventArgs())
    End Sub
    Private Sub cboDestination_Leave(sender As Object, e As EventArgs)
        Dim Ssnum As String

        'Ensure that point ID is a string of no more than 4 characters
        Ssnum = Trim(cboDestination.Text)
        Ssnum = Microsoft.VisualBasic.Left(Ssnum, 4)
        cboDestination.Text = Ssnum

    End Sub
    Private Sub cboSource_SelectedIndexChanged(sender As Object, e As EventArgs)
        cboSource_Leave(cboSource, New System.EventArgs())
    End Sub
    ''' <summary>
    ''' Loads point number 1-9999 from DesFile into the input boxes, fills in a blank orthometric
    ''' height and a blank zone, then recomputes grid values; numbers outside that range leave the
    ''' form unchanged.
    ''' </summary>
    Private Sub cboSource_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboSource.Leave
        Dim szone, tempzn As String
        Dim tempoht, tempelips, thgt As Double
        Dim Ssnum2 As Short
        Dim intError As Short

        Dim LatitudeDD, LongitudeDDD As String
        LatitudeDD = ""
        LongitudeDDD = ""

        szone = ""
        tempzn = ""
        Dim tempzrec As String
        tempzrec = ""

        On Error GoTo ErrHandler
        ' Only the first four characters are kept, so "12345" is read as point 1234.
        cboSource.Text = Microsoft.VisualBasic.Left(cboSource.Text, 4)

        Ssnum2 = Val(cboSource.Text)
        If Ssnum2 > 0 And Ssnum2 < 10000 Then
            'If point does not exist then return 
            ReadRecord(DesFile, intError, Ssnum2) 'Call record No. SSNum
            ' A nonzero intError from ReadRecord is treated as "no such point", and the form is
            ' left untouched.
            If intError > 0 Then
                Exit Sub
            Else
                LatitudeDD = Trim$(Desc.Latitude)
                txtStaName.Text = Trim$(Desc.Designation)
                Ssnum2 = InStr(1, LatitudeDD, ".")
                ' Stored latitude is packed as DDMMSS with an optional fraction; when there is no
                ' point or it sits at position 7, the text is split into DD-MM-SS, e.g.
                ' "391234.5678" becomes "39-12-34.5678". Any other layout leaves the latitude box
                ' unchanged.
                If Ssnum2 = 0 Or Ssnum2 = 7 Then
                    txtLatitude.Text = Microsoft.VisualBasic.Left(LatitudeDD, 2) & "-" & Mid(LatitudeDD, 3, 2) & "-" & Mid(LatitudeDD, 5)
                End If
                If Desc.Hemi1 = "S" Then
                    txtLatitude.Text = "-" & txtLatitude.Text
                End If
                'Longitude is always given in the US as a positive value
                LongitudeDDD = Trim$(Desc.Longitude)
                Ssnum2 = InStr(1, LongitudeDDD, ".")
                ' Longitude uses three degree digits, so the point must be at position 8, e.g.
                ' "0764512.3" becomes "076-45-12.3".
                If Ssnum2 = 0 Or Ssnum2 = 8 Then
                    txtLongitude.Text = Microsoft.VisualBasic.Left(LongitudeDDD, 3) & "-" & Mid(LongitudeDDD, 4, 2) & "-" & Mid(LongitudeDDD, 6)
                End If

                txtElM.Text = Trim$(Desc.OHt)
                txtGeoid.Text = Trim$(Desc.GHt)
                txtEllipHt.Text = Trim$(Desc.EHt)
                ' With no stored orthometric height it is derived as ellipsoid height minus geoid
                ' height, e.g. EHt 30.5 and GHt -33.2 give 63.7.
                If Trim(Desc.OHt) = "" Then
                    tempoht = Val(Desc.EHt)
                    tempelips = Val(Desc.GHt)
                    thgt = tempoht - tempelips
                    txtElM.Text = thgt.ToString("###0.0")
                End If
                ' The zone falls back from the current combo text to the point's stored zone and
                ' then to gblZone1, so an already chosen zone is never overwritten by the record.
                If Trim$(cboSPCZone.Text) = "" Then cboSPCZone.Text = Desc.SPCSZone1
                If Trim$(cboSPCZone.Text) = "" Then
                    cboSPCZone.Text = gblZone1
                End If
                szone = Trim$(cboSPCZone.Text)
                If szone = "" Then
                    'Nothing!!
                Else

                    szone = Fmt3(szone, 5)

                    GetZonePar(szone, tempzn, tempzrec)
                    ' The combo shows only the first 10 characters of the zone record that
                    ' GetZonePar returns.
                    cboSPCZone.Text = Microsoft.VisualBasic.Left(tempzrec, 10)
                End If

                ComputeGPPC()
            End If


        End If
        Exit Sub

ErrHandler:
        MsgBox(Err.Description)
        SaveErrorInfo(Err.Description, "", Me.Name, "cboSource.Leave")

    End Sub
    Private Sub cboSPCZone_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSPCZone.SelectedIndexChanged
        If Trim$(txtLongitude.Text) <> "" Then ComputeGPPC()

    End Sub
    Private Sub cmdClear_Click(sender As Object, e As EventArgs) Handles cmdClear.Click
        Dim tempFlag As Boolean
        Dim tempzone As String
        tempFlag = True
        tempzone = cboSPCZone.Text
        ' When the application title is "DSWorld", ClearAform is called with its third argument
        ' False instead of True.
        If My.Application.Info.Title = "DSWorld" Then tempFlag = False
        ClearAform(Me, True, tempFlag)
        ClearAform(Me, True, tempFlag)
        ' The zone survives the clear because it is captured before ClearAform and written back
        ' afterwards.
        cboSPCZone.Text = tempzone
        If gblUnits = "FEET" Then optSPCFt.Checked = True
    End Sub
    Private Sub cmdExit_Click(sender As Object, e As EventArgs) Handles cmdExit.Click
        ' The zone is stored before the form is cleared, so the next Load or Save restores it.
        SaveSetting(My.Application.Info.Title, "Settings", "Zone", cboSPCZone.Text)
        ClearAform(Me, True, True)
        ClearAform(Me, True, True)
        Me.Tag = ""
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Writes the form's values into the record chosen by the destination point number, creating it
    ''' when ReadRecord reports an error. Only non-blank boxes overwrite the fields already in Desc,
    ''' and the file is re-indexed after a successful write.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Dim intError As Short
        Dim blnNewDesc As Boolean
        Dim sdes, tempz, temphgt, tempehgt, slat, tlng As String
        Dim ErrMsg, szone As String
        Dim ssnum2 As Short
        sdes = ""
        tempz = ""
        temphgt = ""
        tempehgt = ""
        slat = ""
        tlng = ""
        ErrMsg = ""
        szone = ""

        On Error GoTo ErrHandler
        slat = Trim$(txtLatitude.Text)
        ' The southern flag must be read before the dashes are stripped, because stripping also
        ' removes the sign: "-33-51-54.5" becomes "335154.5" with Hemi1 set to "S".
        Dim isSouth As Boolean = slat.StartsWith("-")
        slat = Replace$(slat, "-", "")
        slat = Replace$(slat, ",", "")
        slat = Replace$(slat, " ", "")
        tlng = Trim$(txtLongitude.Text)
        ' Longitude loses every dash, so a leading minus sign is not kept in the saved record.
        tlng = Replace$(tlng, "-", "")
        tlng = Replace$(tlng, ",", "")
        tlng = Replace$(tlng, " ", "")
        temphgt = Trim$(txtElM.Text)
        tempz = Trim$(txtGeoid.Text)
        tempehgt = Trim$(txtEllipHt.Text)
        sdes = UCase$(Trim$(txtStaName.Text))
        szone = UCase$(Trim$(cboSPCZone.Text))
        ssnum2 = Val(cboDestination.Text)
        ' Desc is cleared and then reloaded from the destination record, so blank boxes leave
        ' whatever ReadRecord put there rather than values from a previously shown point.
        ClearDescVariable()
        ReadRecord(DesFile, intError, ssnum2)
        If intError = 0 Then
            blnNewDesc = False
        Else
            blnNewDesc = True
        End If
        With Desc
            ' The point number is written with four digits, e.g. 7 becomes "0007".
            .SSNum = (ssnum2).ToString("0000")
            If Trim(sdes) = "" Then
                'Do nothing
            Else
                .Designation = sdes
            End If
            If Trim(slat) = "" Then
                'Do nothing
            Else
                .Latitude = slat
                If isSouth Then .Hemi1 = "S"
            End If
            If Trim(tlng) = "" Then
                'Do nothing
            Else
                .Longitude = tlng
            End If

            If Trim(temphgt) = "" Then
                'DO NOTHING
            Else
                .OHt = temphgt
            End If
            If Trim(tempz) = "" Then
                'DO NOTHING
            Else
                .GHt = tempz
            End If
            If Trim(tempehgt) = "" Then
                'DO NOTHING
            Else
                .EHt = tempehgt
            End If


            If Trim(szone) = "" Then
                'DO NOTHING
            Else
                .SPCSZone1 = szone
            End If



            ' Nothing is written when DesFile does not exist, and no message is shown for that
            ' case.
            If File.Exists(DesFile) Then
                WriteRecord(DesFile, ssnum2, blnNewDesc, ErrMsg)
                ' An empty ErrMsg means the step succeeded. Otherwise it holds the message the
                ' handler shows in place of Err.Description.
                If ErrMsg = "" Then
                    ReIndex(DesFile, ErrMsg)
                    If ErrMsg = "" Then
                        MsgBox("Position saved to file!")
                    Else
                        GoTo ErrHandler
                    End If
                Else
                    GoTo ErrHandler
                End If
            End If
        End With
        SaveSetting(My.Application.Info.Title, "Settings", "Zone", cboSPCZone.Text)
        ClearAform(Me, True, True)
        ' The zone was stored just above, so this restores it after ClearAform; "MD   1900" is
        ' used only when no setting exists.
        cboSPCZone.Text = GetSetting(My.Application.Info.Title, "Settings", "Zone", "MD   1900")
        If gblUnits = "FEET" Then optSPCFt.Checked = True
        Exit Sub
ErrHandler:
        If ErrMsg = "" Then
            MsgBox(Err.Description)
        Else
            MsgBox(ErrMsg)
        End If
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "cmdSave.Click")

    End Sub
    Private Sub frmGPPC_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormLocationSize(Me)
    End Sub
    Private Sub frmGPPC_KeyDown(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim ctrl As Control
        Dim blnCntrl As Boolean
        Dim Key As Short = eventArgs.KeyCode
        ' KeyData carries the modifier keys above the low 16 bits (Shift &H10000, Control &H20000,
        ' Alt &H40000), so dividing by &H10000 gives 1, 2 or 4. Shift = 2 therefore means Control
        ' alone; Ctrl+Shift gives 3 and is not treated as Ctrl.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        On Error GoTo ErrHandler
        'Set ctrl to the Control that has the focus
        ctrl = Me.ActiveControl
        'Set value based on whether Ctrl key is pressed
        blnCntrl = Shift = 2
        Select Case Key
            Case System.Windows.Forms.Keys.Escape
                Me.Close()
            Case System.Windows.Forms.Keys.F1
                Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\DSWorld.chm", HelpNavigator.Topic, "GPPC.htm")
            Case System.Windows.Forms.Keys.F3
                ' F3 runs the grid-to-geographic direction, including the UTM zone prompt when UTM
                ' is selected.
                btnPCGP_Click(eventSender, eventArgs)
            Case System.Windows.Forms.Keys.C
                If blnCntrl Then
                    ' Clipboard shortcuts act on the whole Text of the focused text, combo or list
                    ' box, not on the selection.
                    If TypeOf ctrl Is TextBox Or TypeOf ctrl Is ComboBox Or TypeOf ctrl Is ListBox Then
                        My.Computer.Clipboard.SetText(ctrl.Text)
                        ' SuppressKeyPress stops the key from also reaching the control, so the
                        ' text is not typed or pasted twice.
                        eventArgs.SuppressKeyPress = True
                    Else
                        'Do nothing
                    End If
                End If
            Case System.Windows.Forms.Keys.V
                If blnCntrl Then
                    If TypeOf ctrl Is TextBox Or TypeOf ctrl Is ComboBox Or TypeOf ctrl Is ListBox Then
                        ctrl.Text = My.Computer.Clipboard.GetText()
                        eventArgs.SuppressKeyPress = True
                    Else
                        'Do nothing
                    End If
                End If
            Case System.Windows.Forms.Keys.X
                If blnCntrl Then
                    If TypeOf ctrl Is TextBox Or TypeOf ctrl Is ComboBox Or TypeOf ctrl Is ListBox Then
                        My.Computer.Clipboard.SetText(ctrl.Text)
                        ctrl.Text = ""
                        eventArgs.SuppressKeyPress = True
                    Else
                        'Do nothing
                    End If
                End If

            Case Else
                'Do nothing
        End Select
        Exit Sub
ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        SaveErrorInfo(Err.Description, "", Me.Name, "MyBase.KeyDown")
    End Sub
    Private Sub frmGPPC_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Me.KeyPress
        CheckKeyPress(eventArgs, 8)
    End Sub
    Private Sub frmGPPC_Load(eventSender As Object, eventArgs As EventArgs) Handles Me.Load
        ' Fills the zone list from Zones.txt in the support folder, restores the last used zone
        ' and selects feet when the global units are FEET.
        Dim zonefile, ErrMsg As String
        Dim setzone As String
        ErrMsg = ""
        setzone = ""
        On Error GoTo ErrHandler
        Call LoadFormLocationSize(Me)
        zonefile = SupportFilePath & "Zones.txt"
        Call LoadComboPart(zonefile, cboSPCZone, 1, 10, ErrMsg)
        ' A nonempty ErrMsg from LoadComboPart is sent to the handler, which shows it after
        ' Err.Description.
        If ErrMsg <> "" Then
            GoTo ErrHandler
        End If

        'Set the SPC Zone to the saved zone if available
        setzone = GetSetting(My.Application.Info.Title,
                "Settings", "Zone", "MD   1900")

        cboSPCZone.Text = setzone

        If gblUnits = "FEET" Then optSPCFt.Checked = True
        Exit Sub
ErrHandler:
        ' FileClose with no arguments closes every file opened through the Visual Basic file
        ' functions, so a failed zone-file read leaves no handle open.
        FileClose()
        MsgBox(Err.Description & vbCrLf & ErrMsg, MsgBoxStyle.Critical)
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "Mybase.Load")

    End Sub
    Private Sub frmGPPC_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Errors are ignored so that failing to store the zone never blocks the form from closing.
        On Error Resume Next
        SaveSetting(My.Application.Info.Title,
                "Settings", "Zone", cboSPCZone.Text)
    End Sub
    Private Sub optSPCFt_CheckedChanged(sender As Object, e As System.EventArgs) Handles optSPCFt.CheckedChanged
        On Error GoTo ErrHandler
        ' The State Plane feet and meters choices both show the zone combo and hide the UTM label;
        ' the grid values are recomputed only when a longitude has been entered.
        If sender.Checked Then
            lblUTMZone.Visible = False
            cboSPCZone.Visible = True
            If txtLongitude.Text = "" Then
                'nothing
            Else
                ComputeGPPC()
            End If
        End If
        Exit Sub
ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        SaveErrorInfo(Err.Description, "", Me.Name, "optSPCFt.CheckedChanged")
    End Sub
    Private Sub OptSPCMt_CheckedChanged(sender As Object, e As System.EventArgs) Handles OptSPCMt.CheckedChanged
        On Error GoTo ErrHandler
        If sender.Checked Then
            lblUTMZone.Visible = False

            cboSPCZone.Visible = True
            If txtLongitude.Text = "" Then
                'nothing

            Else
                ComputeGPPC()
            End If
        End If
        Exit Sub
ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        SaveErrorInfo(Err.Description, "", Me.Name, "OptSPCMt.CheckedChanged")
    End Sub
    Private Sub OptUTM_CheckedChanged(sender As Object, e As System.EventArgs) Handles OptUTM.CheckedChanged
        If sender.Checked Then

            ' UTM hides the State Plane zone combo, because ComputeGPPC derives the UTM zone from
            ' the longitude and shows it in lblUTMZone.
            cboSPCZone.Visible = False
            lblUTMZone.Visible = True
            If txtLongitude.Text = "" Then
                'Nothing

            Else
                ComputeGPPC()

            End If
        End If
    End Sub
    Private Sub txtEast_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtEast.Enter
        txtEast.SelectionStart = 0
        txtEast.SelectionLength = Len(txtEast.Text)
    End Sub
    Private Sub txtEllipHt_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtEllipHt.Leave
        If Trim$(txtLongitude.Text) <> "" Then ComputeGPPC()
    End Sub
    Private Sub txtElM_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtElM.Leave
        ' Unlike the ellipsoid-height handler, this runs without checking the longitude;
        ' ComputeGPPC itself returns early when latitude or longitude is blank.
        ComputeGPPC()
    End Sub
    Private Sub txtGeoid_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtGeoid.Leave
        ComputeGPPC()
    End Sub
    Private Sub txtLatitude_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLatitude.Enter
        txtLatitude.SelectionStart = 0
        txtLatitude.SelectionLength = Len(txtLatitude.Text)
    End Sub
    Private Sub txtLongitude_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLongitude.Enter
        txtLongitude.SelectionStart = 0
        txtLongitude.SelectionLength = Len(txtLongitude.Text)
    End Sub
    ''' <summary>
    ''' Forward conversion from the latitude and longitude boxes. It produces grid northing/easting,
    ''' convergence, scale factor and units, then a combined grid factor when orthometric and geoid
    ''' heights are present, and X/Y/Z when an ellipsoid height was typed.
    ''' </summary>
    Private Sub ComputeGPPC()
        Dim phi, glam, scale, elip_hgt, geoid_hgt, ortho_hgt As Double
        Dim ProjType, sunits As String
        Dim ecefZ, ecefX, ecefY, cc, Xdu, elev_factor, northing, easting, comb_factor As Double
        Dim zonpar As String
        Dim zonename As String

        Dim config As Short

        Dim TempLatDms, TempZone, ccDms As String
        TempZone = ""
        ccDms = ""
        sunits = ""
        zonpar = ""
        zonename = ""
        On Error GoTo ErrHandler
        If Trim$(txtLatitude.Text) = "" Then Exit Sub
        If Trim$(txtLongitude.Text) = "" Then Exit Sub

        TempLatDms = txtLatitude.Text
        ' Both boxes are converted from degree-minute-second text to radians; phi is later tested
        ' for sign to detect the southern hemisphere.
        phi = DMSToRad(TempLatDms)
        TempLatDms = txtLongitude.Text
        glam = DMSToRad(TempLatDms)
        elip_hgt = Val(txtEllipHt.Text)
        If OptUTM.Checked Then
            cboSPCZone.Visible = False
            lblUTMZone.Visible = True
            ' UTMConst builds the zone record from the longitude; its first 10 characters become
            ' the UTM zone label.
            UTMConst(zonpar, glam, config)
            lblUTMZone.Text = Microsoft.VisualBasic.Left(zonpar, 10)
            GPPCTM(zonpar, phi, glam, northing, easting, cc, scale)

            ' For southern latitudes the northing is raised by the 10,000,000 m false northing,
            ' and the sign of the convergence angle is flipped.
            If phi < 0 Then
                northing = northing + 10000000
                cc = cc * -1
            End If
        Else
            cboSPCZone.Visible = True
            lblUTMZone.Visible = False
            ' Only the last four characters of the combo text identify the zone, e.g. "MD   1900"
            ' yields "1900".
            TempZone = Microsoft.VisualBasic.Right(cboSPCZone.Text, 4)
            GetZonePar(zonename, TempZone, zonpar)
            ProjType = Mid$(zonpar, 225, 2)
            ' The projection code picks Lambert conformal, transverse Mercator or oblique
            ' Mercator; any other code leaves northing, easting, convergence and scale at zero.
            Select Case ProjType
                Case "LC"
                    GPPCLC(zonpar, phi, glam, northing, easting, cc, scale)
                Case "TM"
                    GPPCTM(zonpar, phi, glam, northing, easting, cc, scale)
                Case "OM"
                    GPPCOM(zonpar, phi, glam, northing, easting, cc, scale)
            End Select
        End If


        ' Three decimals are shown only when NumDec reports 5 for the latitude text; otherwise the
        ' coordinates are rounded to whole units.
        If NumDec(txtLatitude.Text, True) = 5 Then
            txtNorth.Text = northing.ToString("##,###,##0.000")
            txtEast.Text = easting.ToString("##,###,##0.000")
        Else
            txtNorth.Text = northing.ToString("##,###,##0")
            txtEast.Text = easting.ToString("##,###,##0")
        End If

        RadToDMS(cc, ccDms, 2, 1, False, False)
        txtTheta.Text = ccDms
        txtScale.Text = scale.ToString("0.00000000")

        sunits = Mid(zonpar, 221, 3)
        If sunits = "iFT" Then
            ' Factors are feet per meter: 1/0.3048 for international feet, 39.37/12 for US survey
            ' feet. For example, 400000 m becomes 1,312,335.958 iFT or 1,312,333.333 US ft.
            Xdu = 3.2808398950131235
            If optSPCFt.Checked Then
                txtUnits.Text = "International Feet"
            Else
                txtUnits.Text = "Meters"
            End If
        Else
            Xdu = 3.2808333333333333
            If optSPCFt.Checked Then
                txtUnits.Text = "US Survey Feet"


            Else
                txtUnits.Text = "Meters"
            End If
        End If
        ' The meter values written above are overwritten with feet when feet output is selected.
        If optSPCFt.Checked Then
            If NumDec(txtLatitude.Text, True) = 5 Then
                txtNorth.Text = (northing * Xdu).ToString("##,###,##0.000")
                txtEast.Text = (easting * Xdu).ToString("##,###,##0.000")

            Else
                txtNorth.Text = (northing * Xdu).ToString("##,###,##0")
                txtEast.Text = (easting * Xdu).ToString("##,###,##0")
            End If
        End If
        ortho_hgt = Val(txtElM.Text)
        geoid_hgt = Val(txtGeoid.Text)
        ' A zero from either the orthometric or the geoid box blanks the grid factor. A zero
        ' ellipsoid height is then rebuilt as orthometric plus geoid, e.g. 63.7 + (-33.2) = 30.5.
        If geoid_hgt = 0 Or ortho_hgt = 0 Then
            txtGrid.Text = ""
        Else
            If elip_hgt = 0 Then
                elip_hgt = ortho_hgt + geoid_hgt
            End If
            x_combined_factor(phi, elip_hgt, elev_factor, scale, comb_factor)
            txtGrid.Text = comb_factor.ToString("0.00000000")
        End If

        If Trim$(txtLatitude.Text) = "" Then GoTo SkipConversion
        If Trim$(txtLongitude.Text) = "" Then GoTo SkipConversion
        ' X/Y/Z require a typed ellipsoid height; a height derived just above for the grid factor
        ' is not enough to reach GeoToXYZ.
        If Trim$(txtEllipHt.Text) = "" Then GoTo SkipConversion
        GeoToXYZ(phi, glam, elip_hgt, ecefX, ecefY, ecefZ)
        txtX.Text = ecefX.ToString("#######0.000")
        txtY.Text = ecefY.ToString("#######0.000")
        txtZ.Text = ecefZ.ToString("#######0.000")
SkipConversion:
        Exit Sub
ErrHandler:
        Dim tempMsg As String = ""
        ' Error numbers 16 and 6 get a fixed message; any other error shows an empty message box
        ' titled with the form caption.
        If Err.Number = 16 Or Err.Number = 6 Then tempMsg = "Invalid Zone or Lat/Lon"
        MsgBox(tempMsg, MsgBoxStyle.OkOnly, Me.Text)
        SaveErrorInfo(Err.Description, tempMsg, Me.Name, "ComputeGPPC")
    End Sub
    Private Sub txtNorth_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtNorth.Enter
        txtNorth.SelectionStart = 0
        txtNorth.SelectionLength = Len(txtNorth.Text)
    End Sub
    ''' <summary>
    ''' Inverse conversion: northing/easting go through the zone's inverse projection to latitude,
    ''' longitude, convergence and scale. Then, when X, Y and Z are all filled, latitude, longitude
    ''' and ellipsoid height are replaced by the X/Y/Z result, so the X/Y/Z values win when both are
    ''' present.
    ''' </summary>
    Private Sub ComputePCGP()
        Dim phi, glam, scale, elip_hgt As Double
        Dim ProjType, sunits, latDms, longDms, ccDms, nstr, astr, tempv As String
        Dim northing, easting, Xdu, cc As Double
        Dim UTMZone As Short
        Dim ecefX As Double
        Dim ecefY As Double
        Dim ecefZ As Double
        Dim zonpar, zonname As String
        Dim iu, id As Short
        Dim uflag, rflag As Boolean
        nstr = ""
        astr = ""
        sunits = ""
        latDms = ""
        longDms = ""
        ccDms = ""
        tempv = ""
        zonpar = ""
        zonname = ""

        On Error GoTo ErrHandler
        nstr = txtNorth.Text
        ' Thousands separators are removed so that Val reads "1,312,333" as 1312333 rather than
        ' stopping at the comma.
        nstr = Replace(nstr, ",", "")
        northing = Val(nstr)
        astr = txtEast.Text
        astr = Replace(astr, ",", "")
        easting = Val(astr)
        ' Both coordinates must be positive; otherwise the grid inverse is skipped and only the
        ' X/Y/Z step can run.
        If northing > 0 And easting > 0 Then
            If OptUTM.Checked Then
                ' The UTM zone comes from the label set by btnPCGP_Click; Val ignores the leading
                ' space that Str$ puts there.
                UTMZone = Val(lblUTMZone.Text)
                UTMConst(zonpar, glam, UTMZone)
                txtUnits.Text = "Meters"
            Else
                If optSPCFt.Checked Then
                    cboSPCZone.Visible = True
                    lblUTMZone.Visible = False
                    tempv = Microsoft.VisualBasic.Right(cboSPCZone.Text, 4)
                    GetZonePar(zonname, tempv, zonpar)
                    sunits = Mid(zonpar, 221, 3)
                    If sunits = "iFT" Then
                        Xdu = 3.2808398950131235
                        txtUnits.Text = "International Feet"

                    Else
                        Xdu = 3.2808333333333333
                        txtUnits.Text = "US Survey Feet"
                    End If
                    ' Feet input is divided by the same feet-per-meter factor used forward, so the
                    ' projection routines always receive meters.
                    northing = northing / Xdu
                    easting = easting / Xdu

                Else
                    tempv = Microsoft.VisualBasic.Right(cboSPCZone.Text, 4)
                    GetZonePar(zonname, tempv, zonpar)
                    txtUnits.Text = "Meters"
                End If
            End If
            ProjType = Mid$(zonpar, 225, 2)
            Select Case ProjType
                Case "LC"
                    PCGPLC(zonpar, phi, glam, northing, easting, cc, scale)
                ' UTM zone records carry "UT" and use the same transverse Mercator inverse as
                ' "TM".
                Case "TM", "UT"
                    PCGPTM(zonpar, phi, glam, northing, easting, cc, scale)
                Case "OM"
                    PCGPOM(zonpar, phi, glam, northing, easting, cc, scale)
            End Select

            iu = 3
            id = 5
            uflag = False
            rflag = False
            RadToDMS(phi, latDms, iu, id, uflag, rflag)
            txtLatitude.Text = latDms
            id = 3
            iu = 5
            rflag = False
            uflag = True
            RadToDMS(glam, longDms, id, iu, rflag, uflag)
            txtLongitude.Text = longDms
            iu = 2
            id = 1
            uflag = False
            rflag = False

            RadToDMS(cc, ccDms, iu, id, uflag, rflag)
            txtTheta.Text = ccDms
            txtScale.Text = scale.ToString("0.00000000")
        End If

        If Trim$(txtX.Text) = "" Then GoTo SkipConversion
        If Trim$(txtY.Text) = "" Then GoTo SkipConversion
        If Trim$(txtZ.Text) = "" Then GoTo SkipConversion
        ecefX = Val(txtX.Text)
        ecefY = Val(txtY.Text)
        ecefZ = Val(txtZ.Text)
        XYZToGeo(ecefX, ecefY, ecefZ, elip_hgt, phi, glam)
        id = 3
        iu = 5
        rflag = False
        uflag = False
        RadToDMS(phi, latDms, id, iu, rflag, uflag)
        txtLatitude.Text = latDms
        iu = 3
        id = 5
        uflag = False
        rflag = True
        RadToDMS(glam, longDms, iu, id, uflag, rflag)
        txtLongitude.Text = longDms
        ' The ellipsoid height box is filled only by the X/Y/Z step, never by the grid inverse.
        txtEllipHt.Text = elip_hgt.ToString("###0.000")
SkipConversion:
        Exit Sub
ErrHandler:
        Dim tempMsg As String = ""
        If Err.Number = 16 Or Err.Number = 6 Then tempMsg = "Invalid Zone or Lat/Lon"
        MsgBox(tempMsg, MsgBoxStyle.OkOnly, Me.Text)
        SaveErrorInfo(Err.Description, tempMsg, Me.Name, "ComputePCGP")
    End Sub
    Private Sub txtZ_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtZ.Leave
        ' X/Y/Z conversion runs only when all three boxes hold text.
        If Trim$(txtX.Text) = "" Then Exit Sub
        If Trim$(txtY.Text) = "" Then Exit Sub
        If Trim$(txtZ.Text) = "" Then Exit Sub
        ComputePCGP()
    End Sub
    Private Sub btnPCGP_Click(sender As Object, e As EventArgs) Handles btnPCGP.Click

        If OptUTM.Checked Then
            ' Val returns 0 for non-numeric input or Cancel, which the check below rejects along
            ' with zones above 30.
            Dim uz As Short = CShort(Val(InputBox("Enter UTM Zone:", "UTM to Geographic")))
            If uz = 0 Or uz > 30 Then
                MsgBox("Invalid UTM zone!", MsgBoxStyle.Critical)
                Exit Sub
            End If
            ' Str$ puts a leading space before positive numbers, which the Val call in ComputePCGP
            ' ignores.
            lblUTMZone.Text = Str$(uz)
            lblUTMZone.Visible = True
            cboSPCZone.Visible = False
        End If
        ComputePCGP()

    End Sub
    Private Sub btnGPPC_Click(sender As Object, e As EventArgs) Handles btnGPPC.Click
        ComputeGPPC()
    End Sub
    Private Sub cmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click
        PrintForm1.Print()
    End Sub
End Class
