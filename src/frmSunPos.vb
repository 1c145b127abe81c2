' Computes the sun's and moon's azimuth and altitude for a date, local time and observer position
' entered on the form, and shows them as angle text. The OK handler reads the date picker and time
' box, shifts the time by the GMT offset field, and rolls a time past 24 hours into the next day.
' It then converts latitude and longitude to radians and passes everything to
' modAstroComps.Astro5, whose azimuth and zenith outputs are formatted through modCalcs.RadToDMS.
' Load restores window placement and the saved position, fills the offset from the machine's time
' zone and sets the current time. The Now button reruns the computation, and Print reads whatever
' the labels currently hold.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Friend Class frmSunPos
    Inherits System.Windows.Forms.Form
    Private Sub cmdCancel_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' The form is hidden rather than closed, so the instance and its field values survive for
        ' the next showing.
        Me.Tag = "" : Hide()
    End Sub

    Private Sub cmdNow_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles cmdNow.Click
        CurrentTime()
        ' cmdOkay_Click is called directly so Now uses exactly the same validation and computation
        ' path as the OK button.
        cmdOkay_Click(cmdOkay, New System.EventArgs())
    End Sub

    Public Sub cmdOkay_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles cmdOkay.Click
        Dim dblYear As Double
        Dim dblMonth As Double, dblDay As Double
        Dim MyDateTime As Date
        Dim JD As Double, LineAz As Double, AstroCorrMM As Double, LineDistKM As Double, Sunaz As Double
        Dim ObsElev As Double, MoonAz As Double, GMTOffset As Double, TimeStr As String = ""
        Dim rad2 As Double, T As Double, Latit As Double, Longit As Double
        Dim SunZen As Double, MoonZen As Double, AngleDMS As String = ""
        ' Input fields must be valid.
        ' All values represent the date of the observation.

        MyDateTime = Me.DTP1.Value
        dblYear = MyDateTime.Year
        dblMonth = MyDateTime.Month
        dblDay = MyDateTime.Day
        If dblMonth < 1 Or dblMonth > 12 Or dblDay < 1 Or dblDay > 31 Then
            VB.MsgBox("Invalid date!")
        Else
            'Time field.  May be decimal hours or hh:mm:ss.  May not be blank.
            rad2 = modCalcs.DMSToRad((txtTime.Text))
            ' The time text is parsed like a degree angle, so converting the radians back to
            ' degrees yields decimal hours, e.g. "13:30:00" gives 13.5.
            T = rad2 * 180 / Math.PI
            If T < 0 Or T > 24 Or TimeStr <> "" Then
                VB.MsgBox("Invalid time!" & vbCrLf & TimeStr)
            Else
                ' If the time is over 24 hours, then break it up into
                ' days and hours, such that 25.6 becomes 1 day and 1.6
                ' hours.
                GMTOffset = Val(Me.txtGMTOffset.Text)
                ' With the Load default, a local time of 10.0 and an offset of 5 give T = 15.0.
                T = T + GMTOffset
                MyDateTime = DateSerial(CInt(dblYear), CInt(dblMonth), CInt(dblDay))
                Dim FirstDayOfYear As DateTime = DateSerial(CInt(dblYear), 1, 1)
                ' The day-of-year label counts days since January 1 plus one, so January 1 shows 1
                ' and February 1 shows 32.
                lblJDay.Text = (DateDiff(DateInterval.Day, FirstDayOfYear, MyDateTime, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1).ToString
                If T > 24 Then
                    MyDateTime = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1.0#, MyDateTime)
                    ' For example, T = 25.6 moves the date forward one day and leaves T = 1.6.
                    T = T - 24
                End If

                ' Input Latitude and Longitude in radians.
                Latit = modCalcs.DMSToRad((txtLat.Text))
                Longit = modCalcs.DMSToRad((txtLon.Text))
                ' Convert from date format to Julian Date.
                GetJulian(MyDateTime, JD, T)
                ' Invoke the Astro5 function in module modAstroComps.
                modAstroComps.Astro5(MyDateTime, T, Latit, Longit, ObsElev, LineAz, LineDistKM, Sunaz, SunZen, MoonAz, MoonZen, AstroCorrMM)
                ' Sunaz is an azimuth in radians from Astro5 and is turned into angle text for the
                ' label.
                modCalcs.RadToDMS(Sunaz, AngleDMS, 3, 0, False, False)
                lblSunAz.Text = AngleDMS

                ' Compute Altitude
                modCalcs.RadToDMS(Math.PI / 2 - SunZen, AngleDMS, 3, 0, False, False)
                ' Altitude is the complement of the zenith angle, so a zenith of 30 degrees
                ' displays as 60 degrees.
                lblSunAlt.Text = AngleDMS

                ' Compute Moon position.
                modCalcs.RadToDMS(MoonAz, AngleDMS, 3, 0, False, False)
                lblMoonAz.Text = AngleDMS

                ' Compute Altitude
                modCalcs.RadToDMS(Math.PI / 2 - MoonZen, AngleDMS, 3, 0, False, False)
                lblMoonAlt.Text = AngleDMS
                ' Settings are written only after a successful computation; Load reads back
                ' latitude, longitude and elevation but recomputes the offset from the time zone.
                SaveSetting(My.Application.Info.Title, Me.Name, "GMTOffset", Me.txtGMTOffset.Text)
                SaveSetting(My.Application.Info.Title, Me.Name, "Latitude", Me.txtLat.Text)
                SaveSetting(My.Application.Info.Title, Me.Name, "Longitude", Me.txtLon.Text)
                SaveSetting(My.Application.Info.Title, Me.Name, "Elev", Me.txtElev.Text)
            End If
        End If
    End Sub

    Private Sub frmSunPos_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) _
Handles MyBase.FormClosing
        ' Paired with LoadFormLocationSize in Load, so the window reopens where it was left.
        modFormUtil.SaveFormLocationSize(Me)
    End Sub

    Private Sub frmSunPos_KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            Me.Tag = ""
            Me.Hide()
        ElseIf e.KeyCode = System.Windows.Forms.Keys.F1 Then
            ' F1 opens the help file in the application folder at the sun computation topic
            ' anchor.
            Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\" & "Melvolio.chm", System.Windows.Forms.HelpNavigator.Topic, "Tools.htm" & "#Compute_Sun")
        End If

    End Sub

    Private Sub frmSunPos_KeyPress(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        Select Case KeyAscii
            Case 13 ' carriage return.
                ' Enter is turned into a Tab so focus moves to the next field, and the Enter
                ' character itself is suppressed.
                System.Windows.Forms.SendKeys.Send("{tab}") : KeyAscii = 0
            Case 32 ' space bar.
                ' Do nothing.
            Case 8, 46, Asc("-"), Asc("0") To Asc(":")
                ' Backspace, Decimal point, "-", "0" to "9" and ":" are OK.
            Case Else
                Beep() : KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        ' A zeroed key marks the event handled, so rejected characters never reach the text box.
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub frmSunPos_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim TZ As TimeZone = TimeZone.CurrentTimeZone
        modFormUtil.LoadFormLocationSize(Me)
        ' Val reads only the leading number of the offset text, so an offset of -05:00:00 gives -5
        ' and the field shows 5 after negation.
        Dim GMTOffset As Short = CShort(-Val(TZ.GetUtcOffset(Now).ToString))
        txtGMTOffset.Text = GMTOffset.ToString
        ' The defaults apply only when nothing has been saved under this form's name yet.
        txtLat.Text = GetSetting(My.Application.Info.Title, Me.Name, "Latitude", "38-00-00")
        txtLon.Text = GetSetting(My.Application.Info.Title, Me.Name, "Longitude", "076-00-00")
        txtElev.Text = GetSetting(My.Application.Info.Title, Me.Name, "Elev", "15")

        ' Filling in the current time gives the first computation ready inputs.
        CurrentTime()
    End Sub


    Sub CurrentTime()
        On Error GoTo D1
        Dim d As Date = Now
        Me.DTP1.Value = d
        Dim hh, mm, ss As Short
        hh = CShort(Hour(d)) : mm = CShort(Minute(d)) : ss = CShort(Second(d))

        ' Two-digit padding gives text such as "09:05:07", which the OK handler parses as hours,
        ' minutes and seconds.
        Me.txtTime.Text = Format(hh, "00") & ":" & Format(mm, "00") & ":" & Format(ss, "00")
        Exit Sub
D1:
        MsgBox(Err.Description)
        modFU.SaveErrorInfo(Err.Description, "", Name, "CurrentTime")
    End Sub
    ' The Value property returns a DateTime but also provides a date and/or time in the string in the Text Property.
    ' So set the date and/or time values in DTP1.Value. The data is then converted to text and returned.
    Private Sub DTP1_ValueChanged(sender As Object, e As EventArgs) Handles DTP1.ValueChanged
        ' Each value change resets the display pattern to a four-digit year followed by two-digit
        ' month and day.
        DTP1.CustomFormat = "yyyyMMdd"
    End Sub

    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click

        ' The array has indexes 0 to 18; entries 0 and 1 are left unset and the rest alternate
        ' content and blank spacer lines.
        Dim s(18), strProc, Msg As String
        strProc = ""
        Dim ModuleName As String
        ModuleName = "Sun/Moon Computation"
        Msg = ""
        On Error GoTo D1
        s(2) = ("Date of observation:" & (Me.DTP1.Value.ToString))
        s(3) = ""
        s(4) = "GMT offset:         " & Me.txtGMTOffset.Text & " Hours"
        s(5) = ""
        s(6) = "Local time:         " & Me.txtTime.Text

        s(7) = ""
        s(8) = "Latitude:           " & Me.txtLat.Text
        s(9) = ""
        s(10) = "Longitude:         " & Me.txtLon.Text
        s(11) = ""
        s(12) = "Elevation: (m)     " & Me.txtElev.Text
        s(13) = ""
        s(14) = "Body:     Azimuth     Altitude"
        s(15) = ""
        s(16) = "Sun     " & Me.lblSunAz.Text & "   " & lblSunAlt.Text
        s(17) = ""
        s(18) = "Moon    " & Me.lblMoonAz.Text & "   " & lblMoonAlt.Text

        ' The array is handed to the main form, which prints the report lines.
        frmMain.PrintDoc(s)

        Exit Sub
D1:
        MsgBox(Err.Description & vbCrLf & strProc, MsgBoxStyle.Exclamation)
        modFU.SaveErrorInfo(Err.Description, strProc, Me.Name, "btnPrint.Click")
    End Sub

    Private Sub lblGPSCalLink_Click(sender As Object, e As EventArgs) Handles lblGPSCalLink.Click
        On Error Resume Next
        frmBrowser.StartingAddress = "http://navigationservices.agi.com/GNSSWeb/"
        ' Errors are suppressed so a failure to open the browser form does not interrupt this
        ' dialog.
        frmBrowser.Show()
        frmBrowser.WindowState = FormWindowState.Normal
    End Sub
End Class
