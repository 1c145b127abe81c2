' Shows the time-zone letter and names for a chosen country, state, county and date, next to the
' PC's local time, its time zone and UTC. Leaving each combo fills the next one: country fills the
' state list and state fills the county list. Leaving county, or changing the date, calls
' ComputeZone, which resolves the place with GetTZ and names the zone with GetTZNames. The chosen
' region is read from saved settings on load and written back only by the Exit button. Errors are
' shown in a message box and logged through SaveErrorInfo.
Imports Microsoft.VisualBasic.FileIO
Public Class frmTimeZoneInfo

    Private Sub DTP_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
     Handles DTP.ValueChanged
        On Error GoTo ErrorHandler


        ' ComputeZone sets no On Error handler of its own, so runtime errors raised inside it are
        ' caught by this routine's handler.
        ComputeZone()

exit_Sub:
        Exit Sub

ErrorHandler:
        ' FileClose with no arguments closes every file opened with FileOpen, so a failed lookup
        ' does not leave files open.
        FileClose()
        MsgBox(Err.Description, vbExclamation, "Compute Time Zone")

        modFU.SaveErrorInfo(Err.Description, "", Me.Name, "DTP.ValueChanged")
    End Sub


    Private Sub cboCountry_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles cboCountry.DropDownClosed
        On Error Resume Next

        ' Tabbing out moves focus to the next control, which fires this combo's Leave handler and
        ' fills the next list.
        SendKeys.Send("{tab}")

        Exit Sub
    End Sub


    Private Sub cboCounty_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles cboCounty.DropDownClosed
        On Error Resume Next

        SendKeys.Send("{tab}")

    End Sub

    Private Sub cboCounty_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) _
     Handles cboCounty.Enter

        cboCounty.ForeColor = Color.Black
        ' Selecting the whole text means typing replaces the old entry instead of adding to it.
        cboCounty.SelectionStart = 0
        cboCounty.SelectionLength = Len(cboCounty.Text)
    End Sub

    Private Sub cboState_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles cboState.DropDownClosed
        On Error Resume Next

        SendKeys.Send("{tab}")
    End Sub

    Private Sub cboState_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) _
     Handles cboState.Enter

        cboState.ForeColor = Color.Black

        cboState.SelectionStart = 0
        cboState.SelectionLength = Len(cboState.Text)
    End Sub


    Private Sub frmTimeZoneInfo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
     Handles Me.FormClosing

        Call SaveFormLocationSize(Me)
    End Sub

    Private Sub frmTimeZoneInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
     Handles MyBase.Load

        Dim CallingTZ As TimeZoneInfo = TimeZoneInfo.Local       'Returns the Computer's Time Zone

        ' Any failure below is skipped so the form still opens.
        On Error Resume Next
        Call LoadFormLocationSize(Me)

        Call LoadComboRegion(cboCountry, "Country", "Country")

        ' Setting Text here does not fire Leave, so the state and county lists stay unloaded until
        ' the user leaves those combos.
        cboCountry.Text = GetSetting(My.Application.Info.Title, Me.Name, "Country", "US")
        cboState.Text = GetSetting(My.Application.Info.Title, Me.Name, "State", "")
        cboCounty.Text = GetSetting(My.Application.Info.Title, Me.Name, "County", "")


        txtPCTimeZone.Text = CallingTZ.DisplayName

        ' This box takes the module-level modTimeZones.tzCode, not the local tzCode that
        ' ComputeZone writes to txtTZLetter.
        txtTimeZoneLetter.Text = modTimeZones.tzCode

    End Sub


    Private Sub ComputeZone()

        ' tzCode         - TimeZone 'code' ie. 'E' for Eastern Time

        Dim DST As Boolean
        Dim tzLetterFile As String = ""
        Dim tzCode As String = ""
        Dim tzName As String = ""
        Dim ZoneDate As Date

        ZoneDate = DTP.Value

        ' tzName starts empty, and a non-empty value after GetTZ is treated as a failure and sent
        ' to ErrorHandler.
        GetTZ(cboCountry.Text, cboState.Text, cboCounty.Text, ZoneDate,
           tzCode, tzLetterFile, DST, tzName)

        If tzName <> "" Then
            GoTo ErrorHandler
        Else
            txtTZLetter.Text = tzCode         'Store the one char TimeZone code.
            GetTZNames(DST, txtTZLetter.Text, txtTZName.Text)

        End If



ExitSub:
        Exit Sub

ErrorHandler:
        FileClose()
        ' On the GoTo path no runtime error has occurred, so tzName carries the useful message.
        MsgBox(Err.Description & vbCrLf & tzName, vbExclamation, "Compute Zone")
        Call SaveErrorInfo(Err.Description, tzName, Me.Name, "ComputeZone")
    End Sub
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
     Handles btnExit.Click

        SaveSetting(My.Application.Info.Title, Me.Name, "Country", cboCountry.Text)
        SaveSetting(My.Application.Info.Title, Me.Name, "State", cboState.Text)
        SaveSetting(My.Application.Info.Title, Me.Name, "County", cboCounty.Text)

        Me.Close()

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) _
     Handles Timer1.Tick

        Dim tz As TimeZone = TimeZone.CurrentTimeZone

        Dim dt As DateTime
        dt = DateTime.Now

        ''UTC - Universal Time Coordinates

        Dim year As Integer = dt.Year
        ' The local time is converted to UTC with the TimeZone class, and both clocks are shown as
        ' 24-hour HH:mm:ss.
        Dim utcTime As DateTime = tz.ToUniversalTime(dt)

        txtPCTime.Text = Format(Now, "HH:mm:ss")
        txtUTCTime.Text = Format(utcTime, "HH:mm:ss")

    End Sub

    Private Sub cboState_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) _
     Handles cboState.Leave

        ' The entry is cut to its first two characters, and that text becomes the key that
        ' LoadComboRegion uses to load the counties.
        cboState.Text = Strings.Left(cboState.Text, 2)
        Call LoadComboRegion(cboCounty, "County", cboState.Text)

    End Sub
    Private Sub cboCountry_Leave(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles cboCountry.Leave

        ' As with state, only the first two characters are kept as the key for loading the state
        ' list.
        cboCountry.Text = Strings.Left(cboCountry.Text, 2)
        Call LoadComboRegion(cboState, "State", cboCountry.Text)

    End Sub

    Private Sub cboCounty_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) _
     Handles cboCounty.Leave

        ' Trimming strips stray spaces before the county is passed to GetTZ.
        cboCounty.Text = Trim(cboCounty.Text)

        ComputeZone()
    End Sub

    Private Sub btnViewTZones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
     Handles btnViewTZones.Click

        Dim FileName As String

        FileName = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\"

        ' The report must be written before ViewFile opens the same path in the Documents folder.
        Call GetTimeZoneInfo(FileName & "TimeZoneInfo.txt")

        Call ViewFile(FileName & "TimeZoneInfo.txt", True, 0, "Timezones", "P", False, False, False)

    End Sub
End Class
