' Hosts an embedded WebBrowser with an address combo box, a toolbar and buttons that look up PID
' records typed into txtPids. Addresses typed or picked are navigated at once, a timer polls the
' browser's busy state to switch the title and cursor, and DocumentCompleted syncs the address box
' and, on one dashboard page, fills its login form from UsrID and Pwd. A history of up to 50
' addresses lives in the AddressName collection and is mirrored to the settings store:
' LoadAddresses reads it on load and SaveAddress rewrites it. The PID buttons fetch records
' through shared routines and either show a neighbors listing, open a photo, or write a KML file
' and hand it to StartGoogleEarth.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Data
Imports Microsoft.Win32

Friend Class frmBrowser
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Most-recent-first address history, 1-based like every VB Collection; it is created only in
    ''' LoadAddresses, so SaveAddress depends on the form having loaded first.
    ''' </summary>
    Private AddressName As Collection

    Private intReturnHome As Integer
    Private intLinesNeeded As Integer
    Private intTableRows As Integer
    Private blnAddNewLines As Boolean
    Public StartingAddress As String
    Public Pwd, PhotoName, UsrID As String
    Public FormatText As Boolean
    Private ReadOnly mbDontNavigateNow As Boolean
    Public htmlDoc As HtmlDocument
    Public elem_Input_PID As HtmlElement
    Public elem_Btn_Search As HtmlElement
    Private intLastRowWithText As Integer
    Public strMode As String = ""
    Private strTitle As String = ""
    Private strState As String = ""
    Private strCounty As String = ""
    ''' <summary>
    ''' Holds the URL being left, set in brwWebBrowser_Navigating; the Back button navigates to it,
    ''' so pressing Back twice returns to the page where the first press started.
    ''' </summary>
    Private strLastURL As String = ""

    ''' <summary>
    ''' Reads settings keys Address1 through Address50 from this form's section and stops at the
    ''' first empty value, so a gap ends the list; each value goes to both the combo box and
    ''' AddressName in the same order.
    ''' </summary>
    Private Sub LoadAddresses()
        On Error GoTo ErrorHandler
        Dim j As Short
        Dim s As String

        AddressName = New Collection
        For j = 1 To 50
            s = GetSetting(My.Application.Info.Title, Name, "Address" + j.ToString, "")
            If Len(s) > 0 Then
                cboAddress.Items.Add(s)
                AddressName.Add(s)
            Else
                Exit For
            End If
        Next

        Exit Sub
ErrorHandler:
        ' FileClose with no arguments closes every file opened with FileOpen before the error is
        ' logged.
        FileClose()
        SaveErrorInfo(Err.Description, "", Name, "LoadAddresses")

        Exit Sub

    End Sub

    ''' <summary>
    ''' Puts the address at position 1 of AddressName, first removing any earlier entry that matches
    ''' ignoring case, trims the list to 50 and rewrites the settings keys in list order.
    ''' </summary>
    Private Sub SaveAddress(ByRef strAddress As String)

        Dim j As Short

        'save in combo box and make invisible for history
        cboAddress.Items.Add(strAddress)

        'save on in collection for program use
        For j = 1 To 50
            ' Guards Item(j), since the collection may hold fewer than 50 entries.
            If j > AddressName.Count Then Exit For
            'check to see if already exists
            If LCase(AddressName.Item(j).ToString) = LCase(strAddress) Then
                'yes, so take it out and put it on the front
                AddressName.Remove(j)
                ' Only the first match is removed; leaving here also avoids reading indexes that
                ' shifted after Remove.
                Exit For
            End If
        Next

        'add to top
        If AddressName.Count > 0 Then
            ' Before:=1 inserts at the front, but an empty collection has no index 1 to insert
            ' before, so the plain Add below is used instead.
            AddressName.Add(strAddress, , 1)
        Else
            AddressName.Add(strAddress)
        End If

        'keep size to 50
        If AddressName.Count > 50 Then AddressName.Remove(51)

        'save on in registry for next time as well - old ones removed when hits 50
        For j = 1 To 50
            ' Keys beyond the current count are not touched. Example: three saved addresses plus a
            ' new one writes Address1 to Address4, with the new address in Address1.
            If j > AddressName.Count Then Exit Sub
            SaveSetting(My.Application.Info.Title, Name, "Address" + j.ToString, AddressName.Item(j).ToString)
        Next

        Exit Sub

    End Sub

    ''' <summary>
    ''' Escape hides the form instead of closing it, so the instance and its fields survive for the
    ''' next Show; Ctrl+C, V and X act on the whole Text of a text, combo or list box.
    ''' </summary>
    Private Sub frmBrowser_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Dim ActiveCtrl As Control
        Dim Ctrl As Boolean
        ActiveCtrl = Me.ActiveControl
        ' Ctrl is set only when Control is the sole modifier, so Ctrl+Shift+C falls through
        ' without copying.
        If e.Modifiers = Keys.Control Then Ctrl = True Else Ctrl = False
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Tag = ""
                Me.Hide()
            Case Keys.F1
                'help
                Select Case My.Application.Info.Title
                    Case "DSWorld"
                        Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Dsworld.chm")
                    Case "Melvolio"
                        Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Melvolio.chm")
                    Case "WinDesc", "Calibrate"
                        Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Windesc.chm")
                End Select
            Case Keys.C
                If Ctrl Then
                    If TypeOf ActiveCtrl Is System.Windows.Forms.TextBox Or TypeOf ActiveCtrl Is System.Windows.Forms.ComboBox Or TypeOf ActiveCtrl Is System.Windows.Forms.ListBox Then
                        If ActiveCtrl.Text <> "" Then My.Computer.Clipboard.SetText(ActiveCtrl.Text)
                        e.SuppressKeyPress = True
                    End If
                End If
            Case Keys.V
                If Ctrl Then
                    If TypeOf ActiveCtrl Is System.Windows.Forms.TextBox Or TypeOf ActiveCtrl Is System.Windows.Forms.ComboBox Or TypeOf ActiveCtrl Is System.Windows.Forms.ListBox Then
                        ' Paste replaces the control's entire text, not just the selection.
                        ActiveCtrl.Text = My.Computer.Clipboard.GetText
                        e.SuppressKeyPress = True
                    End If
                End If
            Case Keys.X
                If Ctrl Then
                    If TypeOf ActiveCtrl Is System.Windows.Forms.TextBox Or TypeOf ActiveCtrl Is System.Windows.Forms.ComboBox Or TypeOf ActiveCtrl Is System.Windows.Forms.ListBox Then
                        If ActiveCtrl.Text <> "" Then My.Computer.Clipboard.SetText(ActiveCtrl.Text)
                        ActiveCtrl.Text = ""
                        e.SuppressKeyPress = True
                    End If
                End If

        End Select
        ' Every key reaching this handler is marked handled, not only the ones acted on.
        e.Handled = True
    End Sub

    Private Sub frmBrowser_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Any failure in loading is skipped silently, including a malformed StartingAddress.
        On Error Resume Next

        'set up button
        btnF1.Visible = False
        btnF2.Visible = False
        btnF3.Visible = False
        btnF4.Visible = False
        btnF5.Visible = False

        ' Restores the placement stored by SaveFormLocationSize in FormClosing.
        LoadFormLocationSize(Me)

        'show form
        Me.Show()

        'redraw toolbar
        tbToolBar.Refresh()

        ' StartingAddress is set by the caller before the form loads; New Uri needs an absolute
        ' address, and a failure there simply skips navigation.
        If Len(StartingAddress) > 0 Then
            cboAddress.Text = StartingAddress
            cboAddress.Items.Add(cboAddress.Text)
            ' The timer shows progress in the title until the browser is idle.
            timTimer.Enabled = True
            brwWebBrowser.Navigate(New Uri(StartingAddress))
        End If

        ' Runs after the starting address was added, so that address sits above the saved history
        ' in the list.
        LoadAddresses()
    End Sub

    Private Sub cboAddress_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAddress.SelectedIndexChanged
        'signal to start timer, which will do the navigation after text box looses focus
        On Error Resume Next
        ' mbDontNavigateNow is ReadOnly and assigned nowhere here, so this exit is not taken.
        If mbDontNavigateNow Then Exit Sub
        timTimer.Enabled = True
        If Microsoft.VisualBasic.Left(cboAddress.Text, 4) = "www." Or Not Uri.TryCreate(cboAddress.Text, UriKind.Absolute, Nothing) Then
            cboAddress.Text = "http://" & cboAddress.Text
        ElseIf Microsoft.VisualBasic.Left(cboAddress.Text, 4) = "ftp:" Then
            'ok
        End If
        ' If the text is still not absolute, New Uri raises and Resume Next skips the navigation.
        brwWebBrowser.Navigate(New Uri(cboAddress.Text))
    End Sub

    Private Sub cboAddress_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboAddress.KeyPress
        Dim KeyAscii As Integer = Asc(e.KeyChar)
        On Error Resume Next
        ' Enter (13) runs the same navigation as picking a list item; Handled stops the key from
        ' reaching the combo box.
        If KeyAscii = 13 Then
            e.Handled = True
            cboAddress_SelectedIndexChanged(cboAddress, New System.EventArgs())
        End If
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Placement is saved only here, so hiding the form with Escape does not save it.
    ''' </summary>
    Private Sub frmBrowser_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        NM.SetCapsLockKey(False)

        'save form placement info
        SaveFormLocationSize(Me)
    End Sub

    ''' <summary>
    ''' Polls IsBusy: while loading, the title reads "Working..." with a wait cursor; once idle, the
    ''' timer turns itself off and the page title replaces it.
    ''' </summary>
    Private Sub timTimer_Tick(sender As Object, e As EventArgs) Handles timTimer.Tick
        If Not brwWebBrowser.IsBusy Then
            System.Windows.Forms.Cursor.Current = Cursors.Default
            timTimer.Enabled = False
            Me.Text = brwWebBrowser.DocumentTitle
        Else
            Me.Text = "Working..."
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's Name, so renaming a toolbar item in the designer breaks its
    ''' case here.
    ''' </summary>
    Private Sub tbToolBar_ButtonClick(sender As Object, e As EventArgs) Handles tbBtnBack.Click, tbBtnForward.Click, tbBtnRefresh.Click, tbBtnRefresh.Click, tbBtnHome.Click, tbBtnStop.Click, tbBtnAdd.Click, tbBtnSearch.Click
        Dim Button As ToolStripItem
        ' The implicit cast from Object relies on Option Strict Off.
        Button = sender
        On Error GoTo ErrorHandler

        'starts timer for all but "X"
        timTimer.Enabled = True

        Select Case Button.Name
            Case "tbBtnAdd"
                'add url in edit box to combo box
                If Microsoft.VisualBasic.Left(cboAddress.Text, 4) = "www." Then
                    cboAddress.Text = "http://" & cboAddress.Text
                End If
                ' The extra parentheses pass a copy of Text to the ByRef parameter, so SaveAddress
                ' cannot change the combo box through it.
                SaveAddress((cboAddress.Text))
                MsgBox("URL saved.")

            Case "tbBtnBack"
                cboAddress.Text = strLastURL
                brwWebBrowser.Navigate(strLastURL)
            Case "tbBtnForward"
                brwWebBrowser.GoForward()
            Case "tbBtnRefresh"
                brwWebBrowser.Refresh()
            Case "tbBtnHome"
                brwWebBrowser.GoHome()
            Case "tbBtnSearch"
                brwWebBrowser.GoSearch()
            Case "tbBtnStop"
                ' The timer is stopped before Stop so a later tick cannot put "Working..." back in
                ' the title.
                timTimer.Enabled = False
                brwWebBrowser.Stop()
                Me.Text = brwWebBrowser.DocumentTitle
            Case "tbBtnPrint"
                brwWebBrowser.Print()
            Case "tbBtnSaveAs"
                brwWebBrowser.ShowSaveAsDialog()
        End Select

        Exit Sub

ErrorHandler:
        MsgBox(Err.Description)

    End Sub

    ''' <summary>
    ''' Loads the current address in a separate WebBrowser; PrintDocument prints it once its
    ''' DocumentCompleted fires and then disposes it, leaving the visible page as it is.
    ''' </summary>
    Private Sub tbBtnPrint_Click(sender As Object, e As EventArgs) Handles tbBtnPrint.Click
        Dim tmpWebBrowser As WebBrowser = New WebBrowser()
        AddHandler tmpWebBrowser.DocumentCompleted, AddressOf PrintDocument
        tmpWebBrowser.Url = New Uri(cboAddress.Text)
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub brwWebBrowser_DocumentCompleted(sender As System.Object, e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles brwWebBrowser.DocumentCompleted
        Dim blnSuccess As Boolean

        Dim tmpColumn As String = ""
        Dim mwmName As String = ""
        Dim wcoName As String = ""
        Dim wfoName As String = ""
        Dim wtoName As String = ""
        Dim wtoSecond As String = ""
        Dim wnoName As String = ""

        On Error Resume Next

        ' timRefresh is paused while the new page is handled and restarted at the end.
        timRefresh.Stop()

        ' Kept in the public htmlDoc field so other code can work with the loaded page.
        htmlDoc = brwWebBrowser.Document  'get current document from object Just once.

        Dim RowCount As Integer = GetTableRowCount("uPageCols")
        ' Keeps the address box in step with redirects.
        cboAddress.Text = brwWebBrowser.Url.ToString
        strTitle = htmlDoc.Title

        btnF1.Visible = False
        btnF4.Visible = False
        btnF5.Visible = False

        If InStr(cboAddress.Text, "success") > 0 Then
            blnSuccess = True
        Else
            blnSuccess = False
        End If


        ' Only an exact match of the full address triggers the login fill.
        If cboAddress.Text = "https://jira.example/jira/secure/Dashboard.jspa" Then
            Me.Text = "JIRA"
            Dim JiraUser As HtmlElement = htmlDoc.GetElementById("login-form-username")
            Dim JiraPass As HtmlElement = htmlDoc.GetElementById("login-form-password")
            Dim JiraLogin As HtmlElement = htmlDoc.GetElementById("login")
            ' With no stored password, the password box only gets focus for manual entry.
            If Pwd = "" Then
                JiraPass.Focus()
            Else
                If Not IsNothing(JiraPass) Then
                    NM.SetCapsLockKey(False)
                    JiraUser.SetAttribute("value", UsrID)
                    JiraPass.SetAttribute("value", Pwd)
                    JiraLogin.Focus()
                    ' Enter goes to the focused login element, which submits the filled form.
                    SendKeys.Send("{Enter}")
                End If
            End If
        End If

        timRefresh.Start()

    End Sub

    ''' <summary>
    ''' Handler attached only to the temporary browser from tbBtnPrint_Click.
    ''' </summary>
    Private Sub PrintDocument(sender As Object, e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        Dim tmpWebBrowser As WebBrowser = CType(sender, WebBrowser)
        tmpWebBrowser.Print()
        MessageBox.Show("Sent to Printer")
        tmpWebBrowser.Dispose()

    End Sub

    Private Sub brwWebBrowser_Navigated(sender As System.Object, e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles brwWebBrowser.Navigated
        cboAddress.Text = brwWebBrowser.Url.ToString()
    End Sub
    ''' <summary>
    ''' Returns -1 when no element has the given id, 0 when no document is loaded, otherwise the
    ''' number of TR elements below it, nested tables included. Example: a table with one header row
    ''' and three data rows gives 4.
    ''' </summary>
    Public Function GetTableRowCount(TableID As String) As Integer
        Dim ReturnValue As Integer = 0
        If Not brwWebBrowser.Document Is Nothing Then
            Dim y As HtmlElement = brwWebBrowser.Document.GetElementById(TableID)
            If Not y Is Nothing Then
                For Each x As HtmlElement In y.GetElementsByTagName("TR")
                    ReturnValue += 1
                Next
            Else
                Return -1
            End If
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' When the browser gets focus, multi-line clipboard text becomes comma-separated so it can be
    ''' pasted into a single field: "A1", CRLF, "B2", CRLF becomes "A1,B2".
    ''' </summary>
    Private Sub brwWebBrowser_GotFocus(sender As Object, e As EventArgs) Handles brwWebBrowser.GotFocus
        Dim btext As String = ""

        btext = Clipboard.GetText
        If btext <> "" Then
            ' CRLF is tested before a bare LF so no carriage returns are left behind.
            If InStr(btext, vbCrLf) > 0 Then
                btext = Replace(btext, vbCrLf, ",")
                ' Only one trailing comma is removed, and blank lines become consecutive commas.
                If Microsoft.VisualBasic.Right(btext, 1) = "," Then btext = Microsoft.VisualBasic.Left(btext, Len(btext) - 1)
                If btext <> "" Then Clipboard.SetText(btext)
            ElseIf InStr(btext, vbLf) > 0 Then
                btext = Replace(btext, vbLf, ",")
                If Microsoft.VisualBasic.Right(btext, 1) = "," Then btext = Microsoft.VisualBasic.Left(btext, Len(btext) - 1)
                If btext <> "" Then Clipboard.SetText(btext)
            End If
        End If
    End Sub

    Private Sub frmBrowser_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        On Error Resume Next
        NM.SetCapsLockKey(False)
    End Sub

    Private Sub btnPhoto_Click(sender As Object, e As EventArgs) Handles btnPhoto.Click
        Dim ErrMsg As String = ""
        On Error GoTo ErrorHandler
        ' Only the first six characters of txtPids are used, and nothing is fetched unless
        ' isValidPID accepts them.
        Dim Pid As String = Microsoft.VisualBasic.Left(txtPids.Text, 6)
        If isValidPID(Pid) Then
            frmMain.ViewWPhoto(Pid, ErrMsg)
        End If
        ' A non-empty ErrMsg falls through into the handler, which shows and logs it.
        If ErrMsg = "" Then Exit Sub

ErrorHandler:
        FileClose()
        MsgBox(Err.Description & vbCrLf & ErrMsg)
        SaveErrorInfo(Err.Description, ErrMsg, Name, "btnPhoto.click")

        Exit Sub

    End Sub

    Private Function SetIEKeyforWebBrowserControl(appName As String) As Boolean
        Dim regkey As RegistryKey = Nothing
        Dim strRegResults As String = ""
        Try
            ' On a 64-bit system the key under Wow6432Node is opened; writable access under
            ' LocalMachine can fail without rights, which lands in the Catch.
            If Environment.Is64BitOperatingSystem = True Then
                regkey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION", True)
            Else
                regkey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION", True)
            End If
            If regkey Is Nothing Then
                MessageBox.Show("Application Settings Failed - Address Not found")
                Return False
            End If

            ' A missing value makes GetValue return Nothing, which Convert.ToString turns into an
            ' empty string.
            strRegResults = Convert.ToString(regkey.GetValue(appName))
            If strRegResults = "11000" Then
                MessageBox.Show("Required Application Settings Present")
                regkey.Close()
                Return True
            End If
            ' Only an absent value is written; an existing different value is kept and reported.
            ' Example: an existing 10001 shows "Ref: 10001" and returns False.
            If String.IsNullOrEmpty(strRegResults) Then regkey.SetValue(appName, 11000, RegistryValueKind.DWord)

            strRegResults = Convert.ToString(regkey.GetValue(appName))
            If strRegResults = "11000" Then
                MessageBox.Show("Application Settings Applied Successfully")
                Return True
            Else
                MessageBox.Show("Application Settings Failed, Ref: " & strRegResults)
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show("Application Settings Failed")
            MessageBox.Show(ex.Message)
            Return False
        Finally
            'Close the Registry Key
            If Not regkey Is Nothing Then regkey.Close()
        End Try

    End Function

    Private Sub btnNeighbor_Click(sender As Object, e As EventArgs) Handles btnNeighbor.Click
        Dim ErrMsg As String = ""
        Dim j, i As Integer
        Dim strNeighbors As String = ""
        Dim P() As String
        Dim idbArr() As String
        Dim nbrArr() As String
        Dim NbrLines() As String
        Dim MarkNames() As String
        Dim LatList() As String
        Dim LonList() As String
        Dim NbrArrStr() As String

        On Error GoTo ErrorHandler

        ReDim P(0)
        ReDim idbArr(0)
        ReDim NbrArrStr(0)

        ' With an empty box the user is prompted, and the answer stays in txtPids.
        If txtPids.Text = "" Then
            txtPids.Text = InputBox("Enter PID(s):")
        End If

        ' Exactly six characters is one PID; longer input is split on the first separator found,
        ' comma before space before CRLF.
        Select Case Len(txtPids.Text)
            Case 0
                Exit Sub
            Case 6 'just PID
                P(0) = txtPids.Text
            Case Else 'more than one
                If InStr(txtPids.Text, ",") > 0 Then
                    P = Split(txtPids.Text, ",")
                ElseIf InStr(txtPids.Text, " ") > 0 Then
                    P = Split(txtPids.Text, " ")
                ElseIf InStr(txtPids.Text, vbCrLf) > 0 Then
                    P = Split(txtPids.Text, vbCrLf)
                End If
        End Select


        frmMain.sbStatusBar.Items(0).Text = "Retrieving mark data for all"
        ' Fetches one "|"-separated record string per PID into idbArr; a non-empty ErrMsg aborts.
        GetIDBDataForAllJson(P, idbArr, gblTimeOut, ErrMsg, False)
        If ErrMsg <> "" Then GoTo ErrorHandler
        frmMain.PB.Value = frmMain.PB.Maximum * 0.2
        ' P is resized and refilled with the PID from each record, so all four arrays keep the
        ' same index per record.
        ReDim MarkNames(UBound(idbArr))
        ReDim P(UBound(idbArr))
        ReDim LatList(UBound(idbArr))
        ReDim LonList(UBound(idbArr))
        For i = 0 To UBound(idbArr)
            'get pid, name, pos for the single source point
            nbrArr = Split(idbArr(i), "|")
            ' Fields up to index 32 are needed; Mid drops the first character of fields 31 and 32.
            ' Shorter records get blank strings of the column widths so the arrays stay aligned.
            If UBound(nbrArr) > 31 Then
                MarkNames(i) = Fmt3(nbrArr(2), 30) 'name
                P(i) = nbrArr(4) 'pid
                LatList(i) = Mid(nbrArr(31), 2)
                LonList(i) = Mid(nbrArr(32), 2)
            Else
                MarkNames(i) = Space(30)
                P(i) = Space(6)
                LatList(i) = Space(13)
                LonList(i) = Space(14)
            End If
        Next

        ' Neighbors are looked up from the parallel latitude and longitude lists.
        GetNeighborsForAllJSON(LatList, LonList, NbrArrStr, ErrMsg, True)
        If ErrMsg <> "" Then GoTo ErrorHandler

        For i = 0 To UBound(NbrArrStr)
            If NbrArrStr(i) <> "" Then
                ' Each result holds CRLF-separated lines of "|" fields; blank lines are skipped
                ' and chosen fields are padded with Fmt3 into fixed-width columns.
                NbrLines = Split(NbrArrStr(i), vbCrLf)
                For j = 0 To UBound(NbrLines)
                    If Trim(NbrLines(j)) <> "" Then
                        nbrArr = Split(NbrLines(j), "|")
                        strNeighbors = strNeighbors & nbrArr(1) & " " & nbrArr(3) & " " & Fmt3(nbrArr(4), 30) & " " & Fmt3(nbrArr(5), 6) & " " & Fmt3(nbrArr(6), 8) & " " & Fmt3(nbrArr(10), 6) & " " & Fmt3(nbrArr(11), 8) & " " & Fmt3(nbrArr(9), 1) & " " & Fmt3(nbrArr(15), 13) & " " & nbrArr(16) & vbCrLf
                    End If
                Next
            End If
        Next

        ViewFile(strNeighbors, False, 0, "Neighbors", "D", False, True, False)

        Exit Sub

ErrorHandler:
        MsgBox(Err.Description & vbCrLf & ErrMsg)

        Exit Sub

    End Sub

    Private Sub brwWebBrowser_Navigating(sender As Object, e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles brwWebBrowser.Navigating
        ' The page being left: the combo already holds the new address when it started the navigation.
        strLastURL = Convert.ToString(brwWebBrowser.Url)
    End Sub

    Private Sub cmdGoogleView_Click(sender As Object, e As EventArgs) Handles cmdGoogleView.Click
        Dim arrDMS(5), arrAllPointsInfo() As String
        Dim arrTmp() As String
        Dim arrInput() As String
        Dim msg As String = ""
        Dim i, FileNo As Integer
        ' The same KML file is overwritten on every click.
        Dim googleKmlName As String = gblAppDataFolder & "Dsdata.kml"
        Dim RadLat, RadLon, DecLat, DecLon As Double
        Dim strLat As String = ""
        Dim strLon As String = ""

        ReDim arrInput(0)
        ReDim arrAllPointsInfo(0)

        On Error GoTo ErrorHandler

        If txtPids.Text = "" Then
            txtPids.Text = InputBox("Enter PID(s):")
        End If

        Select Case Len(txtPids.Text)
            Case 0
                Exit Sub
            ' A single PID is looked up first, and fields 31 and 32 of its record (leading
            ' character dropped) are handed to GetNeighborJSON together with arrInput.
            Case 6 'just PID, so also get neighbors
                arrInput(0) = txtPids.Text
                GetIDBData(arrInput(0), arrAllPointsInfo, gblTimeOut, msg)
                strLat = Mid(arrAllPointsInfo(31), 2)
                strLon = Mid(arrAllPointsInfo(32), 2)
                GetNeighborJSON(strLat, strLon, arrInput, gblTimeOut, msg, False, False, False, False)
            Case Else 'more than one
                If InStr(txtPids.Text, ",") > 0 Then
                    arrInput = Split(txtPids.Text, ",")
                ElseIf InStr(txtPids.Text, " ") > 0 Then
                    arrInput = Split(txtPids.Text, " ")
                ElseIf InStr(txtPids.Text, vbCrLf) > 0 Then
                    arrInput = Split(txtPids.Text, vbCrLf)
                End If
        End Select

        ' Records are fetched for every entry of arrInput; the loop below reads arrAllPointsInfo
        ' at the same indexes.
        GetIDBDataForAllJson(arrInput, arrAllPointsInfo, gblTimeOut, msg, False)
        If msg <> "" Then GoTo ErrorHandler

        FileNo = FreeFile()
        FileOpen(FileNo, googleKmlName, OpenMode.Output)
        ' GoogleHdr writes the opening of the document that the closing tags written after the
        ' loop end.
        GoogleHdr(FileNo, "0.7")

        'target in the center
        arrTmp = Split(arrAllPointsInfo(0), "|")

        strLat = Mid(arrTmp(31), 2)
        strLon = Mid(arrTmp(32), 2)
        ' The position text is converted to radians and then to decimal degrees; the longitude is
        ' passed negated to GoogleLookAt.
        RadLat = DMSToRad(strLat)
        RadLon = DMSToRad(strLon)
        DecLat = RadToDeg(RadLat)
        DecLon = RadToDeg(RadLon)

        GoogleLookAt(FileNo, DecLat, -DecLon, 250, 0, 0)

        ' One placemark is written per input entry, taking its name, PID and position from fixed
        ' field positions of that entry's record.
        For i = 0 To UBound(arrInput)
            arrTmp = Split(arrAllPointsInfo(i), "|")
            GooglePlacePt(FileNo, arrTmp(2), arrTmp(4), arrTmp(2), Microsoft.VisualBasic.Left(arrTmp(31), 1), Mid(arrTmp(31), 2), Microsoft.VisualBasic.Left(arrTmp(32), 1), Mid(arrTmp(32), 2), "", arrTmp(34), "", "", "Web", "", arrDMS, arrTmp(15), arrTmp(18), arrTmp(21), arrTmp(17), arrTmp(13), "", "", arrTmp(3), msg)
            If msg <> "" Then GoTo ErrorHandler
        Next

        PrintLine(FileNo, "</Document>")
        PrintLine(FileNo, "</kml>")
        FileClose(FileNo)

        StartGoogleEarth(googleKmlName, msg)
        If msg <> "" Then GoTo ErrorHandler


        Exit Sub

ErrorHandler:
        ' Closes the KML file too if the failure came while it was open.
        FileClose()
        MsgBox(Err.Description & vbCrLf & msg, vbExclamation, strTitle)

        Exit Sub
    End Sub


End Class
