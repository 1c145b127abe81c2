' Shows one comma-separated record as label/value rows in the DGV1 grid, lets the user edit the
' values with per-row key filtering, then checks them and hands the rebuilt record back through
' the form's Tag. SetUpForm has to run before editing starts. It fills RecFld and strKeySet, which
' the key handlers and the save code then read. Grid row n always holds RecFld(n), and that is
' what lets strKeySet, the key handlers and save all index by row. On a valid save Tag holds the
' rejoined record; Cancel sets Tag to "Canceled" and Escape sets it to "".
Option Strict Off
Option Explicit On
Friend Class frmRIEdit
    Inherits System.Windows.Forms.Form

  ' Title        : Read/write RI data.

  ' CALLS     : MsgBox
  '           : FileClose
  '           : SaveErrorInfo

  Dim blnFlag As Boolean
  ''' <summary>
  ''' Trimmed fields of the record being edited, with element 0 as the record type. SetUpForm fills
  ''' it and cmdSave_Click_1 overwrites it from the grid.
  ''' </summary>
  Dim RecFld() As String
    ''' <summary>
    ''' One character per value row, starting at row 1, giving the key class for that row. A digit
    ''' is its own class, and T, E, W, H and F stand for 10 to 14. For RI "134341", row 1 gets class
    ''' 1, row 2 class 3 and row 5 class 4.
    ''' </summary>
    Dim strKeySet As String

    ''' <summary>
    ''' The record must have at least as many fields as its type's case reads. A short record raises
    ''' an index error, which goes to ErrorHandler and leaves the grid partly filled.
    ''' </summary>
    Public Sub SetUpForm(ByRef Record As String)
        On Error GoTo ErrorHandler

        ' Splitting is on bare commas with no quoting, so a comma inside a value shifts every
        ' later field by one.
        RecFld = Split(Record, ",")

        Dim intNumRecs As Short
        ' Trimming here means the grid and the later exact-match checks see "CF", not " CF".
        For intNumRecs = 0 To UBound(RecFld)
            RecFld(intNumRecs) = Trim(RecFld(intNumRecs))
        Next

        Dim strRec As String
        strRec = RecFld(0)
        DGV1.Rows.Clear()
        ' Row 0 is always the record type, so value rows line up with RecFld indexes from 1.
        DGV1.Rows.Add("Record type", RecFld(0))

        Select Case strRec
            Case "II"

                Me.Text = "Instrument Index and Calibration Record"
                ' The loop counter is reused as the count of value rows, and the form height is
                ' computed from it.
                intNumRecs = 7

                DGV1.Rows.Add("Equipment Code (nnn):", RecFld(1))
                DGV1.Rows.Add("Serial Number (8a):", RecFld(2))
                DGV1.Rows.Add("Maker (16a):", RecFld(3))
                DGV1.Rows.Add("Model (12a):", RecFld(4))
                DGV1.Rows.Add("Owner (20a):", RecFld(5))
                DGV1.Rows.Add("Calibration Date (ccyymmdd):", RecFld(6))
                DGV1.Rows.Add("Stadia Constant (nnn):", RecFld(7))

                intNumRecs = 7
                strKeySet = "1348311"
            Case "RI"
                ' A blank field 4 is shown and saved as "0".
                If RecFld(4) = "" Then
                    RecFld(4) = "0"
                End If
                DGV1.Rows.Add("Equipment Code (nnn):", RecFld(1))
                DGV1.Rows.Add("Serial Number (8a):", RecFld(2))
                DGV1.Rows.Add("Maker (16a):", RecFld(3))
                DGV1.Rows.Add("Model (12a):", RecFld(4))
                DGV1.Rows.Add("Rod Units (CF/CM/CY/HC/MM):", RecFld(5))
                DGV1.Rows.Add("Grad Code: (1-4)", RecFld(6))
                intNumRecs = 6
                strKeySet = "134341"

            Case "RC"
                DGV1.Rows.Add("Equipment Code (nnn):", RecFld(1))
                DGV1.Rows.Add("Serial Number (8a):", RecFld(2))
                DGV1.Rows.Add("Owner (20a):", RecFld(3))
                DGV1.Rows.Add("Calibration Lab (6a):", RecFld(4))
                DGV1.Rows.Add("Calibration Date (ccyymmdd):", RecFld(5))
                DGV1.Rows.Add("Calibration Temp (nn.n):", RecFld(6))
                DGV1.Rows.Add("Cal Temp Scale (C/F):", RecFld(7))
                DGV1.Rows.Add("COE x 10000 (.nnnnn):", RecFld(8))
                DGV1.Rows.Add("COE Flag (A/ ):", RecFld(9))
                DGV1.Rows.Add("Rod Excess x 1000 (+/-.nnnn):", RecFld(10))
                DGV1.Rows.Add("Rod Excess Flag (a):", RecFld(11))
                DGV1.Rows.Add("Index Error (+/-.nnnn):", RecFld(12))
                DGV1.Rows.Add("Index Error Flag (a):", RecFld(13))
                DGV1.Rows.Add("Rod Offset (+/-.nnnn):", RecFld(14))
                DGV1.Rows.Add("Rod Offset Flag (a):", RecFld(15))
                DGV1.Rows.Add("3 Sigma Error: (.nn)", RecFld(16))

                intNumRecs = 16
                ' Sixteen characters, one for each of rows 1 to 16.
                strKeySet = "1344124242424249"

            Case "RO"
                DGV1.Rows.Add("Equipment Code (nnn):", RecFld(1))
                DGV1.Rows.Add("Serial Number (8a):", RecFld(2))
                DGV1.Rows.Add("Laboratory (6a):", RecFld(3))
                DGV1.Rows.Add("Calibration Date (ccyymmdd):", RecFld(4))
                DGV1.Rows.Add("Calibration Temp (nn.n):", RecFld(5))
                DGV1.Rows.Add("Calib Temp Scale (C/F):", RecFld(6))
                DGV1.Rows.Add("Length Units (FT/MT/YD/CM/MM):", RecFld(7))
                DGV1.Rows.Add("Rod Scale Measured (L/H):", RecFld(8))
                DGV1.Rows.Add("Starting Pt of Int (nnn):", RecFld(9))
                DGV1.Rows.Add("Ending Pt of Int (nnn):", RecFld(10))
                DGV1.Rows.Add("Interval Length (7n):", RecFld(11))
                DGV1.Rows.Add("Rejection Code (a):", RecFld(12))
                DGV1.Rows.Add("Starting Pt of Int (nnn):", RecFld(13))
                DGV1.Rows.Add("Ending Pt of Int (nnn):", RecFld(14))
                DGV1.Rows.Add("Interval Length (7n):", RecFld(15))
                DGV1.Rows.Add("Rejection Code (a):", RecFld(16))
                DGV1.Rows.Add("Starting Pt of Int (nnn):", RecFld(17))
                DGV1.Rows.Add("Ending Pt of Int (nnn):", RecFld(18))
                DGV1.Rows.Add("Interval Length (7n):", RecFld(19))
                DGV1.Rows.Add("Rejection Code (a):", RecFld(20))

                intNumRecs = 20
                ' The W at position 6 gives row 6, Calib Temp Scale, key class 12.
                strKeySet = "13422W44112411241124"

            Case "TX"
                DGV1.Rows.Add("Equipment Code (nnn):", RecFld(1))
                DGV1.Rows.Add("Serial Number (8a):", RecFld(2))
                DGV1.Rows.Add("Text (60a):", RecFld(3))
                intNumRecs = 3
                strKeySet = "138"
            ' An unknown type shows only the type row. intNumRecs keeps its value after the loop,
            ' UBound + 1, and strKeySet keeps whatever it held before.
            Case Else

        End Select

        ' Each row adds 26 to a fixed 233. For II that is 7 * 26 + 233 = 415.
        Me.Height = intNumRecs * 26 + 233

        Exit Sub

ErrorHandler:
        ' FileClose with no arguments closes every file opened through FileOpen.
        FileClose()
        MsgBox(Err.Description, , "Set Up Form RIEdit")
        SaveErrorInfo(Err.Description, "", Me.Name, "SetUpForm")

    End Sub
    Private Sub cmdExit_Click(ByVal Sender As Object, ByVal e As EventArgs)
        Me.Tag = ""
        Me.Close()
    End Sub

    Private Sub frmRIEdit_Activated(ByVal Sender As Object, ByVal e As EventArgs) Handles Me.Activated
        ' Where the platform can't report the Insert state (Mono) the error is passed by and
        ' that panel shows "Insert".
        On Error Resume Next
        If Control.IsKeyLocked(Keys.Insert) Then
            StatusBar1.Items(1).Text = "Insert"
        Else
            StatusBar1.Items(1).Text = "Overwrite"
        End If
    End Sub

    Private Sub frmRIEdit_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Stores the position and size that LoadFormLocationSize restores on the next load.
        SaveFormLocationSize(Me)
    End Sub

    Private Sub frmRIEdit_KeyDown(ByVal Sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            Me.Tag = ""
            Me.Close()
        End If
    End Sub

    Private Sub frmRIEdit_Load(ByVal Sender As Object, ByVal e As EventArgs) Handles Me.Load
        LoadFormLocationSize(Me)
    End Sub

    Private Sub Cell_Keydown(ByVal Sender As Object, ByVal e As KeyEventArgs) Handles DGV1.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                ' Up also queues a Tab keystroke. The event is not marked handled, so the grid's
                ' own Up handling still runs.
                SendKeys.Send("{tab}")
            Case Else
        End Select

    End Sub

    Private Sub frmRIEdit_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Refreshes both lock panels after each key release; errors are passed over the same way
        ' as in Activated.
        On Error Resume Next
        If Control.IsKeyLocked(Keys.Insert) Then
            StatusBar1.Items(1).Text = "Insert"
        Else
            StatusBar1.Items(1).Text = "Overwrite"
        End If

        If Control.IsKeyLocked(Keys.NumLock) Then
            StatusBar1.Items(0).Text = "Num Lock"
        Else
            StatusBar1.Items(0).Text = ""
        End If
    End Sub

    Private Sub DataGridView1_EditingControlShowing(ByVal sender As Object,
                                                    ByVal e As Windows.Forms.DataGridViewEditingControlShowingEventArgs) _
                                                      Handles DGV1.EditingControlShowing

        ' Only the value column, index 1, is filtered. The cast assumes its editing control is a
        ' TextBox.
        If DGV1.CurrentCell.ColumnIndex = 1 And e.Control IsNot Nothing Then

            Dim col As TextBox = CType(e.Control, TextBox)

            ' The grid reuses one editing control across cells. Removing the handlers before
            ' adding them keeps each key from firing them more than once.
            RemoveHandler col.KeyDown, AddressOf TextBox_KeyDown
            RemoveHandler col.KeyPress, AddressOf TextBox_KeyPress
            AddHandler col.KeyDown, AddressOf TextBox_KeyDown
            AddHandler col.KeyPress, AddressOf TextBox_KeyPress

        End If

    End Sub

    Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = System.Windows.Forms.Keys.Space Then
            blnFlag = True
        End If

    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Dim intKeySet As Integer
        ' Row 0 is the record type. Other rows look up their class in strKeySet.
        Dim intRow As Integer = DGV1.CurrentRow.Index
        If intRow > 0 Then
            ' Mid is 1-based, so row n reads character n, matching RecFld(n). Val of a letter is
            ' 0, and the checks below then replace it. A row past the end of strKeySet gets "" and
            ' so class 0.
            intKeySet = CInt(Val(Mid(strKeySet, intRow, 1)))
            If Mid(strKeySet, intRow, 1) = "T" Then intKeySet = 10
            If Mid(strKeySet, intRow, 1) = "E" Then intKeySet = 11
            If Mid(strKeySet, intRow, 1) = "W" Then intKeySet = 12
            If Mid(strKeySet, intRow, 1) = "H" Then intKeySet = 13
            If Mid(strKeySet, intRow, 1) = "F" Then intKeySet = 14
        Else
            ' Row 0, the record type cell, uses key class 3, as in frmBBKEditor.
            intKeySet = 3
        End If

        ' The class chosen above goes to CheckKeyPress along with the key event.
        CheckKeyPress(e, CShort(intKeySet))

        ' A Space flagged on key down is suppressed whatever the row's class.
        If blnFlag Then e.Handled = True
        blnFlag = False

    End Sub

    Private Sub cmdExit_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles cmdExit.Click
        ' "Canceled" lets the caller tell a cancel apart from a saved record.
        Me.Tag = "Canceled"
        Me.Close()
    End Sub

    Private Sub cmdSave_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSave.Click
        Dim strRec As String
        Dim intNumRecs As Integer
        Dim strTag As String
        Dim strMsg As String = ""

        ' Copying stops at the shorter of the field list and the grid. Extra parsed fields keep
        ' their original values, and grid values are not trimmed again.
        For intNumRecs = 0 To Math.Min(UBound(RecFld), DGV1.Rows.Count - 1)
            RecFld(intNumRecs) = CStr(DGV1.Rows(intNumRecs).Cells(1).Value)
        Next

        ' Row 0 is copied back too, so an edited type cell picks the validation branch below.
        strRec = RecFld(0)
        Select Case strRec
            Case "II"

                ' II equipment codes must be 200 to 299 and the other types 300 to 399. Val reads
                ' the leading number, so "250x" counts as 250.
                If Val(RecFld(1)) < 200 Or Val(RecFld(1)) > 299 Then strMsg = "Invalid equipment code" & vbCrLf
                If RecFld(2) = "" Then strMsg = strMsg & "Serial number missing" & vbCrLf
                If RecFld(6) = "" Then strMsg = strMsg & "Calibration date missing" & vbCrLf
                ' This check runs even after the missing-date check above has matched, so both
                ' messages can appear.
                If isValidDate(RecFld(6)) = False Then strMsg = strMsg & "Calibration date invalid" & vbCrLf
                If RecFld(7) = "" Then strMsg = strMsg & "Stadia constant missing" & vbCrLf

            Case "RI"

                If Val(RecFld(1)) < 300 Or Val(RecFld(1)) > 399 Then strMsg = "Invalid equipment code" & vbCrLf
                If RecFld(2) = "" Then strMsg = strMsg & "Serial number missing" & vbCrLf
                ' The match is exact and case-sensitive, so "cf" is rejected.
                If RecFld(5) <> "CF" And RecFld(5) <> "CM" And RecFld(5) <> "CY" And RecFld(5) <> "HC" And RecFld(5) <> "MM" Then strMsg = strMsg & "Invalid rod units" & vbCrLf
                ' Val allows fractions, so "2.5" passes the 1 to 4 range check.
                If Val(RecFld(6)) < 1 Or Val(RecFld(6)) > 4 Then strMsg = strMsg & "Invalid graduation code" & vbCrLf

            Case "RC"

                If Val(RecFld(1)) < 300 Or Val(RecFld(1)) > 399 Then strMsg = "Invalid equipment code" & vbCrLf
                If RecFld(2) = "" Then strMsg = strMsg & "Serial number missing" & vbCrLf
                If RecFld(4) = "" Then strMsg = strMsg & "Calibration lab missing" & vbCrLf
                If isValidDate(RecFld(5)) = False Then strMsg = strMsg & "Calibration date invalid" & vbCrLf
                If RecFld(6) = "" Then strMsg = strMsg & "Calibration temp missing" & vbCrLf
                If RecFld(7) <> "C" And RecFld(7) <> "F" Then strMsg = strMsg & "Invalid temperature scale" & vbCrLf

            Case "RO"

                If Val(RecFld(1)) < 300 Or Val(RecFld(1)) > 399 Then strMsg = "Invalid equipment code" & vbCrLf
                If RecFld(2) = "" Then strMsg = strMsg & "Serial number missing" & vbCrLf
                If RecFld(3) = "" Then strMsg = strMsg & "Calibration lab missing" & vbCrLf
                If isValidDate(RecFld(4)) = False Then strMsg = strMsg & "Calibration date invalid" & vbCrLf
                If RecFld(5) = "" Then strMsg = strMsg & "Calibration temp missing" & vbCrLf
                If RecFld(6) <> "C" And RecFld(6) <> "F" Then strMsg = strMsg & "Invalid temperature scale" & vbCrLf
                If RecFld(7) <> "FT" And RecFld(7) <> "MT" And _
                   RecFld(7) <> "YD" And RecFld(7) <> "MM" And _
                   RecFld(7) <> "CM" Then strMsg = strMsg & "Invalid length units" & vbCrLf
                If RecFld(8) <> "L" And RecFld(8) <> "H" Then strMsg = strMsg & "Invalid rod scale" & vbCrLf
                If RecFld(9) = "" Then strMsg = strMsg & "Starting point missing" & vbCrLf
                If RecFld(10) = "" Then strMsg = strMsg & "Ending point missing" & vbCrLf
                If RecFld(11) = "" Then strMsg = strMsg & "Interval length missing" & vbCrLf
                ' Only the first interval group, fields 9 to 12, is checked; groups two and three
                ' are saved as entered.
                If RecFld(12) = "" Then strMsg = strMsg & "Rejection code missing" & vbCrLf

            ' TX records are saved without any checks.
            Case "TX"

            Case Else

        End Select

        ' All failures are shown in one message box, and the form stays open so they can be
        ' corrected.
        If strMsg <> "" Then
            MsgBox(strMsg)
        Else
            ' The fields are joined with ", ". Because SetUpForm trims each field, this record can
            ' be passed back into SetUpForm and produces the same values.
            strTag = Join(RecFld, ", ")
            Me.Tag = strTag
            Me.Close()
        End If

    End Sub

End Class
