''' <summary>
''' An on-screen keyboard dialog that builds a string in txtEntry from button clicks and hands it
''' back to the control that had focus. Each key button's Tag holds a character code, and btn_Click
''' uses it to insert, delete or toggle the Function and Shift modes at the insertion point
''' intCurLoc. setKeyFace relabels the keys for the current mode and hides keys according to an
''' input-mode number read from Me.Tag. Return stores the trimmed text in Me.Tag, copies it to
''' ctlControlHadFocus and closes the dialog. Activated and Deactivate restore and save the window
''' position, and text preloaded on activation counts as selected until the first key replaces it.
''' </summary>
Public Class dlgKeyBd
    ''' <summary>
    ''' blnSelected marks preloaded text as selected, so the next key press other than Return
    ''' replaces it instead of inserting into it.
    ''' </summary>
    Dim blnFunction, blnShift, blnSelected As Boolean
    Public blnFileNames As Boolean ' Typing file name - allow dash
    ''' <summary>
    ''' A value of 0 is treated as 100 on the first key press; only the default character branch
    ''' enforces this limit.
    ''' </summary>
    Public intNumChar As Integer ' No. of char accepted

    ''' <summary>
    ''' Zero-based count of characters before the insertion point; every edit splices with
    ''' Left(text, intCurLoc) &amp; new &amp; Mid(text, intCurLoc + 1).
    ''' </summary>
    Dim intCurLoc As Integer
    Public ctlControlHadFocus As Control ' Control that currently has focus
    Public frmActiveForm As Control ' Pass frmActive when activated
    Private Sub btn_Click(sender As Object, e As EventArgs) Handles btn0.Click, btn1.Click, btn13.Click, btn32.Click, btn42.Click, btn44.Click, btn46.Click, btn47.Click, btn48.Click, btn49.Click, btn50.Click, btn51.Click, btn52.Click, btn53.Click, btn54.Click, btn55.Click, btn56.Click, btn57.Click, btn58.Click, btn63.Click, btn65.Click, btn66.Click, btn67.Click, btn68.Click, btn69.Click, btn70.Click, btn71.Click, btn72.Click, btn73.Click, btn74.Click, btn75.Click, btn76.Click, btn77.Click, btn78.Click, btn79.Click, btn80.Click, btn81.Click, btn82.Click, btn83.Click, btn84.Click, btn85.Click, btn86.Click, btn87.Click, btn88.Click, btn89.Click, btn90.Click, btn92.Click
        ' The key code comes from the clicked button's Tag, read late-bound through sender.
        Dim intKey As Integer = Val(sender.tag)
        If intNumChar = 0 Then intNumChar = 100
        ' Shift and Function toggles also wipe selected text here. A dialog titled "File Name"
        ' keeps its preloaded text so keys edit it.
        If blnSelected And intKey <> 13 And Me.Text <> "File Name" Then txtEntry.Text = "" : intCurLoc = 0 ' If data is selected. Clear it when a keydown
        blnSelected = False

        Select Case intKey
            Case 0 ' Toggle Function
                If blnFunction = False Then
                    blnFunction = True
                Else
                    blnFunction = False
                End If
                blnShift = False
                setKeyFace()
            Case 1 ' Toggle Shift
                If blnShift = False Then
                    blnShift = True
                Else
                    blnShift = False
                End If
                setKeyFace()
            Case 8
                If intCurLoc > 0 Then
                    ' Removes the character before the insertion point, for example "ABC" with
                    ' intCurLoc 2 becomes "A" & "C" = "AC" with intCurLoc 1.
                    txtEntry.Text = Strings.Left(txtEntry.Text, intCurLoc - 1) & Mid(txtEntry.Text, intCurLoc + 1)
                    intCurLoc -= 1
                    txtEntry.SelectionStart = intCurLoc
                End If
            ' Keys.Tab is code 9. The trimmed entry goes to a TextBox or ComboBox source, and
            ' focus then moves on from frmActiveForm.
            Case Keys.Tab ' TAB
                Me.Tag = Trim(txtEntry.Text)
                If ctlControlHadFocus IsNot Nothing Then
                    If TypeOf ctlControlHadFocus Is ComboBox Or TypeOf ctlControlHadFocus Is TextBox Then
                        ctlControlHadFocus.Text = Me.Tag.ToString
                    End If
                End If
                If Me.SelectNextControl(frmActiveForm, True, True, True, True) Then
                Else
                End If

            ' Me.Tag receives the trimmed text for the caller, while the source control gets the
            ' untrimmed text. Exit Sub skips the lowercasing and setKeyFace, which would otherwise
            ' run after Close.
            Case 13 ' RETURN
                Me.Tag = Trim(txtEntry.Text)
                If ctlControlHadFocus IsNot Nothing Then
                    ctlControlHadFocus.Text = txtEntry.Text
                End If
                Me.txtEntry.Text = ""
                Me.Close() ' Actually exit routine
                Exit Sub
            Case 32 ' SPACE
                txtEntry.Text = Strings.Left(txtEntry.Text, intCurLoc) & " " & Mid(txtEntry.Text, intCurLoc + 1)
                intCurLoc += 1
                txtEntry.SelectionStart = intCurLoc
            ' With Function on, this key is DEL and clears the whole entry. Otherwise it inserts
            ' its current face, which is "." normally or "+" under Shift.
            Case 46 ' '.' Or DELETE
                If blnFunction Then
                    txtEntry.Text = ""
                    intCurLoc = 0
                Else
                    txtEntry.Text = Strings.Left(txtEntry.Text, intCurLoc) & btn46.Text & Mid(txtEntry.Text, intCurLoc + 1)
                    intCurLoc += 1
                    txtEntry.SelectionStart = intCurLoc

                End If
                blnFunction = False
            Case 73 ' 'I'
                ' In Function mode the face reads "&&", the escaped form that displays a single
                ' ampersand. The default branch would insert both characters, so a single "&" is
                ' inserted here instead.
                If blnFunction Then
                    txtEntry.Text = Strings.Left(txtEntry.Text, intCurLoc) & "&" & Mid(txtEntry.Text, intCurLoc + 1)
                    intCurLoc += 1
                    txtEntry.SelectionStart = intCurLoc

                    blnFunction = False
                Else
                    txtEntry.Text = Strings.Left(txtEntry.Text, intCurLoc) & "I" & Mid(txtEntry.Text, intCurLoc + 1)
                    intCurLoc += 1
                    txtEntry.SelectionStart = intCurLoc
                End If
            Case Else

                If Len(txtEntry.Text) >= intNumChar Then
                    Beep()
                Else
                    ' Under Function or Shift the button's face text is inserted; otherwise Chr of
                    ' the Tag code is used. For example, btn65 inserts "A" normally and "`" in
                    ' Function mode. Function resets after one character, but Shift stays on until
                    ' toggled.
                    txtEntry.Text = Strings.Left(txtEntry.Text, intCurLoc) & If(blnFunction Or blnShift, CType(sender, Control).Text, Chr(intKey)) & Mid(txtEntry.Text, intCurLoc + 1)
                    intCurLoc += 1
                    txtEntry.SelectionStart = intCurLoc
                    blnFunction = False
                End If
        End Select

        ' Runs after every key except Return, so the whole entry stays lower case when entering
        ' file names.
        If blnFileNames Then ' Force lower case
            txtEntry.Text = LCase(txtEntry.Text)
        End If
        setKeyFace()
    End Sub

    ''' <summary>
    ''' Function takes priority over Shift when relabelling. Under Shift, only btn44 and btn46
    ''' change faces; the letter faces are the same as in normal mode.
    ''' </summary>
    Public Sub setKeyFace()
        If blnFunction Then
            btn44.Text = ","
            btn46.Text = "DEL"
            btn65.Text = "`"
            btn66.Text = "~"
            btn67.Text = "!"
            btn68.Text = "@"
            btn69.Text = "#"
            btn70.Text = "$"
            btn71.Text = "%"
            btn72.Text = "^"
            btn73.Text = "&&"
            btn74.Text = "("
            btn75.Text = ")"
            btn76.Text = "_"
            btn77.Text = "="
            btn78.Text = "["
            btn79.Text = "]"
            btn80.Text = "{"
            btn81.Text = "}"
            btn82.Text = "|"
            btn83.Text = ";"
            btn84.Text = """"
            btn85.Text = "<"
            btn86.Text = ">"
            lblStatus.Text = "FUNC"

        ElseIf blnShift Then
            btn44.Text = "-"
            btn46.Text = "+"
            btn65.Text = "A"
            btn66.Text = "B"
            btn67.Text = "C"
            btn68.Text = "D"
            btn69.Text = "E"
            btn70.Text = "F"
            btn71.Text = "G"
            btn72.Text = "H"
            btn73.Text = "I"
            btn74.Text = "J"
            btn75.Text = "K"
            btn76.Text = "L"
            btn77.Text = "M"
            btn78.Text = "N"
            btn79.Text = "O"
            btn80.Text = "P"
            btn81.Text = "Q"
            btn82.Text = "R"
            btn83.Text = "S"
            btn84.Text = "T"
            btn85.Text = "U"
            btn86.Text = "V"
            lblStatus.Text = "SHIFT"
        Else
            btn44.Text = ","
            btn46.Text = "."
            btn65.Text = "A"
            btn66.Text = "B"
            btn67.Text = "C"
            btn68.Text = "D"
            btn69.Text = "E"
            btn70.Text = "F"
            btn71.Text = "G"
            btn72.Text = "H"
            btn73.Text = "I"
            btn74.Text = "J"
            btn75.Text = "K"
            btn76.Text = "L"
            btn77.Text = "M"
            btn78.Text = "N"
            btn79.Text = "O"
            btn80.Text = "P"
            btn81.Text = "Q"
            btn82.Text = "R"
            btn83.Text = "S"
            btn84.Text = "T"
            btn85.Text = "U"
            btn86.Text = "V"
            lblStatus.Text = ""
        End If

        Dim ctlControl As Control
        ' Buttons whose Tag codes are not listed in a case keep whatever visibility they already
        ' had.
        Select Case Val(Me.Tag) ' 1 = Numeric input only, 3 = Alpha
            Case 1 ' Only numbers and decimal point
                For Each ctlControl In Me.Controls
                    If TypeOf ctlControl Is Button Then
                        Select Case Val(ctlControl.Tag)
                            Case 0, 1, 42, 44, 47, 58, 63, 65 To 90, 92 ' Do not show
                                ctlControl.Visible = False
                            Case 46, 48 To 57
                                ctlControl.Visible = True
                        End Select
                    End If
                Next
            ' Like numeric mode, but also shows Shift (1), which gives "-" and "+", and ",".
            Case 2 ' Phone numbers
                For Each ctlControl In Me.Controls
                    If TypeOf ctlControl Is Button Then
                        Select Case Val(ctlControl.Tag)
                            Case 0, 42, 47, 58, 63, 65 To 90, 92 ' Do not show
                                ctlControl.Visible = False
                            Case 1, 44, 46, 48 To 57
                                ctlControl.Visible = True
                        End Select
                    End If
                Next
            ' Letters, ":" (58), Backspace, Return and Space are shown, and every other button is
            ' hidden.
            Case 3 ' Show alpha keys only
                For Each ctlControl In Me.Controls
                    If TypeOf ctlControl Is Button Then
                        Select Case Val(ctlControl.Tag)
                            Case 8, 13, 32, 58, 65 To 90
                                ctlControl.Visible = True
                            Case Else
                                ctlControl.Visible = False
                        End Select
                    End If
                Next

            Case Else
                For Each ctlControl In Me.Controls
                    If TypeOf ctlControl Is Button Then
                        ctlControl.Visible = True
                    End If
                Next
        End Select
    End Sub
    ''' <summary>
    ''' Clicking into the text box drops the selection flag, so later keys insert at the cursor
    ''' rather than wiping the text.
    ''' </summary>
    Private Sub txtEntry_Click(sender As Object, e As EventArgs) Handles txtEntry.Click
        blnSelected = False
    End Sub

    ''' <summary>
    ''' Preloads the source control's text only when the entry is empty, so text typed earlier is
    ''' not overwritten.
    ''' </summary>
    Private Sub txtEntry_GotFocus(sender As Object, e As EventArgs) Handles txtEntry.GotFocus
        ' Post data into the text box
        If ctlControlHadFocus IsNot Nothing AndAlso txtEntry.Text = "" Then
            If TypeOf ctlControlHadFocus Is TextBox Or TypeOf ctlControlHadFocus Is ComboBox Then
                txtEntry.Text = ctlControlHadFocus.Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter on a physical keyboard closes the dialog like the Return button. It resets both modes
    ''' but does not copy the text to ctlControlHadFocus.
    ''' </summary>
    Private Sub txtEntry_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtEntry.KeyPress
        Dim intAsc As Integer = Asc(e.KeyChar)
        If intAsc = 13 Then
            Me.Tag = Trim(txtEntry.Text)
            txtEntry.Text = ""
            blnShift = False
            blnFunction = False
            Me.Close()
        Else
        End If
    End Sub
    ''' <summary>
    ''' Each time the text box loses focus, the insertion point moves to the end of the text.
    ''' </summary>
    Private Sub txtEntry_LostFocus(sender As Object, e As EventArgs) Handles txtEntry.LostFocus
        intCurLoc = Len(txtEntry.Text)
    End Sub

    Private Sub dlgKeyBd_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Restore last choosen position and size
        If Not Me.WindowState = FormWindowState.Minimized Then
            ' GetSetting reads the VB application registry settings under the application title
            ' and form name, and a missing value defaults to "0".
            Me.Top = Val(GetSetting(My.Application.Info.Title, Me.Name, "Top", "0"))
            Me.Left = Val(GetSetting(My.Application.Info.Title, Me.Name, "Left", "0"))
        End If

        setKeyFace()
        If Len(txtEntry.Text) > 0 Then
            ' Preloaded text counts as selected, so the first key other than Return replaces it.
            blnSelected = True 'All selected start and then reset when any change is made
            ' For file names, the cursor is placed at the end so keys append to the preloaded
            ' name.
            If Me.Text = "File Name" Then intCurLoc = Len(txtEntry.Text)
        End If
    End Sub

    Private Sub dlgKeyBd_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        ' Save results unless last layout was minimal
        If Not Me.WindowState = FormWindowState.Minimized Then
            SaveSetting(My.Application.Info.Title, Me.Name, "Top", Me.Top.ToString)
            SaveSetting(My.Application.Info.Title, Me.Name, "Left", Me.Left.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Activated runs after Load, so the saved Top and Left it applies are set after this call.
    ''' </summary>
    Private Sub dlgKeyBd_Load(sender As Object, e As EventArgs) Handles Me.Load
        LoadFormLocationSize(Me)
    End Sub

    ''' <summary>
    ''' Backspace has its own handler, which does not clear preselected text, lowercase the entry or
    ''' refresh the key faces. The deletion is the same as in btn_Click's case 8.
    ''' </summary>
    Private Sub btn8_Click(sender As Object, e As EventArgs) Handles btn8.Click
        If intCurLoc > 0 Then
            txtEntry.Text = Strings.Left(txtEntry.Text, intCurLoc - 1) & Mid(txtEntry.Text, intCurLoc + 1)
            intCurLoc -= 1
            txtEntry.SelectionStart = intCurLoc
        End If
    End Sub

End Class
