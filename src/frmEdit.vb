' Provides a multi-purpose text editing window around the txtEdit rich text box. The caller
' chooses its behaviour by setting EditFileMode, EditFileName, blnUnix and the form's Name before
' showing it. Each activation reconfigures menus, read-only state and the status bar from the
' mode, and the key handlers filter and upper-case typed characters to match. Editing paths raise
' ChangesNotSaved, and the close paths check it, together with a text length compared against
' OrgTextLen, before offering mnuSaveFile_Click, which rewrites the file with DOS or UNIX line
' endings. In PID and PIDList modes the form acts as a dialog that hides itself and reports
' through Tag, while the PID menu items pass the selected text to lookup helpers and show the
' results with ViewFile.
Imports System.IO

''' <summary>
''' One class serves several named instances: handlers test Me.Name (frmOriginal, frmHisText,
''' frmUpdate, dlgInput and others) to vary behaviour and to clear the global flags that mark an
''' instance as active.
''' </summary>
Friend Class frmEdit
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set from the real keyboard state on every activation and toggled on each Caps Lock release;
    ''' KeyPress upper-cases lower-case letters while it is True.
    ''' </summary>
    Dim blnCapsOn As Boolean '                           flag to indicate if CAPS LOCK is on
    ''' <summary>
    ''' Only drives the Insert/Overwrite label in status bar slot 4; txtEdit_KeyUp toggles it.
    ''' </summary>
    Dim blnInsert As Boolean '                           flag to indicate if insert is on
    Dim blnNumLock As Boolean '                          flag to indicate if Num Lock is on
    ''' <summary>
    ''' Set by the caller before Load, which sizes the form at 9 pixels per column and 18 per row.
    ''' </summary>
    Public intColumns As Integer
    Public intRows As Integer
    ''' <summary>
    ''' Chooses line endings on save: True writes LF only, False writes CRLF; also shown as UNIX or
    ''' DOS in status bar slot 5.
    ''' </summary>
    Public blnUnix As Boolean
    ''' <summary>
    ''' Raised by every editing path and by most key releases, cleared at the end of
    ''' mnuSaveFile_Click and in mnuCloseEditor_Click; the close paths also force it True when the
    ''' text length differs from OrgTextLen.
    ''' </summary>
    Public ChangesNotSaved As Boolean
    ''' <summary>
    ''' Expected to be View, Edit, AllChar, Linebyline, PIDList or PID, compared as exact strings;
    ''' any other value matches no branch in frmEdit_Activated.
    ''' </summary>
    Public EditFileMode As String
    ''' <summary>
    ''' Target of the save paths; its last three characters select help topics, Recompute
    ''' availability and line renumbering, and an empty value or one containing CRLF makes
    ''' mnuSaveFile_Click ask for a name.
    ''' </summary>
    Public EditFileName As String
    Public ErrText As String
    ''' <summary>
    ''' Zero-based position from which the next Find Next search starts; advanced past each match
    ''' and reset by clicks in txtEdit.
    ''' </summary>
    Dim lngStart As Integer
    Dim OldCaption As String
    ''' <summary>
    ''' Text length when the form was last activated or saved; a different length at close time
    ''' counts as an unsaved change, though an edit that keeps the length the same is not caught
    ''' this way.
    ''' </summary>
    Dim OrgTextLen As Integer
    Dim strFind As String
    ''' <summary>
    ''' Copy of the whole text taken just before cut, paste, line delete and replace-all.
    ''' </summary>
    Dim strLastDTxt As String

    ''' <summary>
    ''' Converts the caret's character index into a 1-based line number, so a caret on the third
    ''' line gives 2 + 1 = 3, and also stores it in the global gblCurrentLine.
    ''' </summary>
    Public Function GetCurrentLine() As Integer
        Dim intIndex As Integer
        Dim intLine As Integer

        intIndex = txtEdit.SelectionStart
        intLine = txtEdit.GetLineFromCharIndex(intIndex) + 1
        gblCurrentLine = intLine
        GetCurrentLine = intLine

    End Function

    ''' <summary>
    ''' Column is the caret index minus the index of its line's first character, plus 1: a line
    ''' starting at index 20 with the caret at 23 gives column 4.
    ''' </summary>
    Public Function GetCurrentCol() As Integer
        Dim intIndex As Integer
        Dim intLine As Integer
        Dim intline1stIndex As Integer

        intIndex = txtEdit.SelectionStart
        intLine = txtEdit.GetLineFromCharIndex(intIndex)
        intline1stIndex = txtEdit.GetFirstCharIndexFromLine(intLine)
        GetCurrentCol = intIndex - intline1stIndex + 1

    End Function

    ''' <summary>
    ''' Hides the find panel and returns its space to the text box, leaving room for the status bar
    ''' only.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        fraSearchNReplace.Visible = False

        'move the textbox towards top
        txtEdit.Height = Me.ClientRectangle.Height - sb.Height
    End Sub

    ''' <summary>
    ''' Case-insensitive search by upper-casing both texts. Example: text "ab CD", search "cd" from
    ''' lngStart 0: InStr(1, "AB CD", "CD") is 4, stepping back gives index 3, "CD" is selected, and
    ''' lngStart becomes 3 + 2 = 5, so the next search starts at 1-based 6, just past the match.
    ''' </summary>
    Public Sub cmdFindNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFindNext.Click
        On Error Resume Next

        txtEdit.Focus()
        strFind = txtFind.Text
        'Try Find
        txtEdit.SelectionStart = InStr(lngStart + 1, UCase(txtEdit.Text), UCase(strFind))


        'if found - then select the text
        If txtEdit.SelectionStart > 1 Then
            ' InStr returns a 1-based position that was stored straight into SelectionStart, so
            ' stepping back one gives the 0-based start of the match.
            txtEdit.SelectionStart = txtEdit.SelectionStart - 1
        End If

        lngStart = txtEdit.SelectionStart + Len(strFind)

        'make the selection length equal to length of search text
        'so that it is like solidly selected...
        txtEdit.SelectionLength = Len(strFind)
    End Sub

    ''' <summary>
    ''' Dialog result for PID and PIDList modes: the caller reads Tag after the form hides, and
    ''' hiding instead of closing keeps the instance and its text available.
    ''' </summary>
    Private Sub cmdOkay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOkay.Click
        Me.Tag = "OK"
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Replaces whatever is selected, normally the match highlighted by Find Next, then moves on to
    ''' the following match, so repeated clicks step through the text.
    ''' </summary>
    Private Sub cmdReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReplace.Click

        'simply replace the selected text
        txtEdit.SelectedText = txtReplace.Text
        ChangesNotSaved = True
        cmdFindNext_Click(cmdFindNext, New System.EventArgs())

    End Sub

    ''' <summary>
    ''' Asks first, with No as the default button, then replaces every occurrence in one call;
    ''' Replace compares case-sensitively here, unlike the upper-cased search in cmdFindNext_Click.
    ''' </summary>
    Private Sub cmdReplaceAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReplaceAll.Click
        Dim MResult As Integer

        MResult = MsgBox("This will replace all occurrences!" & vbCrLf & "Continue?", MsgBoxStyle.Question + MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2)
        If MResult = MsgBoxResult.No Then
            Exit Sub
        End If

        strLastDTxt = txtEdit.Text
        txtEdit.Text = Replace(txtEdit.Text, txtFind.Text, txtReplace.Text)
        ChangesNotSaved = True
    End Sub

    ''' <summary>
    ''' Runs on every activation, not only the first, so a changed EditFileMode takes effect the
    ''' next time the form is activated; each branch also resets OrgTextLen, making the current text
    ''' the baseline for change detection.
    ''' </summary>
    Private Sub frmEdit_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        On Error GoTo L0

        ' Hidden on every activation; only the Linebyline branch can show it again, which
        ' overrides what frmEdit_Load set.
        mnuRecomp.Visible = False

        ' View: read-only, with copy and search kept and all editing menus hidden.
        If EditFileMode = "View" Then
            blnCapsOn = True
            Me.ControlBox = True
            MainMenu1.Visible = True
            mnuFile.Visible = True
            mnuEdit.Visible = False
            mnuSearch.Visible = True
            pmnuCut.Visible = False
            pmnuCopy.Visible = True
            pmnuPaste.Visible = False
            txtEdit.ReadOnly = True
            mnuInsLine.Visible = False
            pmnuInsertLine.Visible = False
            mnuDelLine.Visible = False
            pmnuDeleteLine.Visible = False
            mnuEditLine.Visible = False
            pmnuEditLine.Visible = False
            mnuWrapText.Visible = True
            sb.Visible = True
            pnlOkCancel.Visible = False
            OrgTextLen = Len(txtEdit.Text)
            Me.MaximizeBox = True

        ElseIf EditFileMode = "Edit" Then
            ' Edit: free clipboard editing of the whole text; the line-oriented menus stay hidden.
            blnCapsOn = True
            Me.ControlBox = True
            MainMenu1.Visible = True
            mnuFile.Visible = True
            mnuEdit.Visible = True
            mnuSearch.Visible = True
            pmnuCut.Visible = True
            pmnuCopy.Visible = True
            pmnuPaste.Visible = True
            txtEdit.ReadOnly = False
            mnuInsLine.Visible = False
            mnuDelLine.Visible = False
            mnuEditLine.Visible = False
            mnuWrapText.Visible = True
            sb.Visible = True
            pnlOkCancel.Visible = False
            OrgTextLen = Len(txtEdit.Text)
            Me.MaximizeBox = True


        ElseIf EditFileMode = "AllChar" Then
            ' AllChar is configured like Edit; the difference lies in the KeyPress filters, which
            ' let every character through in this mode.
            blnCapsOn = False
            Me.ControlBox = True
            MainMenu1.Visible = True
            mnuFile.Visible = True
            mnuEdit.Visible = True
            mnuSearch.Visible = True
            pmnuCut.Visible = True
            pmnuCopy.Visible = True
            pmnuPaste.Visible = True
            txtEdit.ReadOnly = False
            mnuInsLine.Visible = False
            mnuDelLine.Visible = False
            mnuEditLine.Visible = False
            mnuWrapText.Visible = True
            sb.Visible = True
            pnlOkCancel.Visible = False
            OrgTextLen = Len(txtEdit.Text)
            Me.MaximizeBox = True

        ElseIf EditFileMode = "Linebyline" Then
            ' Linebyline: changes go through Insert, Delete and Edit Line, which act on the line
            ' that txtEdit_Click selects; the Edit menu and word wrap are not offered.
            blnCapsOn = True
            Me.ControlBox = True
            MainMenu1.Visible = True
            mnuFile.Visible = True
            mnuEdit.Visible = False
            txtEdit.ReadOnly = False
            mnuSearch.Visible = True
            mnuInsLine.Enabled = True
            mnuDelLine.Enabled = True
            mnuEditLine.Enabled = True
            mnuInsLine.Visible = True
            pmnuInsertLine.Visible = True
            mnuDelLine.Visible = True
            pmnuDeleteLine.Visible = True
            mnuEditLine.Visible = True
            mnuWrapText.Visible = False
            sb.Visible = True
            pnlOkCancel.Visible = False
            OrgTextLen = Len(txtEdit.Text)

            ' Recompute is offered only for names ending in lvl or bok, compared
            ' case-insensitively on the last three characters.
            If LCase(Microsoft.VisualBasic.Right(EditFileName, 3)) = "lvl" Or LCase(Microsoft.VisualBasic.Right(EditFileName, 3)) = "bok" Then mnuRecomp.Visible = True
            Me.MaximizeBox = True


        ElseIf EditFileMode = "PIDList" Then
            ' PIDList: the form becomes a compact OK/Cancel dialog with no menus, status bar,
            ' control box or maximize box.
            blnCapsOn = True
            Me.ControlBox = False
            MainMenu1.Visible = False
            mnuFile.Visible = False
            mnuEdit.Visible = False
            mnuSearch.Visible = False
            pmnuCut.Visible = True
            pmnuCopy.Visible = True
            pmnuPaste.Visible = True
            txtEdit.ReadOnly = False
            mnuInsLine.Visible = False
            mnuDelLine.Visible = False
            mnuEditLine.Visible = False
            mnuWrapText.Visible = False
            sb.Visible = False
            pnlOkCancel.Visible = True
            OrgTextLen = Len(txtEdit.Text)
            Me.MaximizeBox = False

        ElseIf EditFileMode = "PID" Then
            ' PID: like PIDList but without the clipboard popup items; a click on a valid PID in
            ' txtEdit returns it through Tag.
            blnCapsOn = True
            Me.ControlBox = False
            MainMenu1.Visible = False
            pmnuCut.Visible = False
            pmnuCopy.Visible = False
            pmnuPaste.Visible = False
            txtEdit.ReadOnly = False
            sb.Visible = False
            pnlOkCancel.Visible = True
            OrgTextLen = Len(txtEdit.Text)
            Me.MaximizeBox = False
        End If

        ' The caption shows the path only when the file exists; otherwise it keeps its current
        ' text.
        If File.Exists(EditFileName) = True Then Me.Text = EditFileName

        ' Status bar slots used by this form: 0 line, 1 column, 2 Num Lock, 3 Caps Lock, 4
        ' Insert/Overwrite, 5 line-ending style, 6 selection length.
        If My.Computer.Keyboard.NumLock Then
            sb.Items(2).Text = "Num Lock"
            blnNumLock = True
        Else
            sb.Items(2).Text = ""
            blnNumLock = False
        End If

        ' The real Caps Lock state replaces whatever value the mode branch gave blnCapsOn.
        If My.Computer.Keyboard.CapsLock Then
            sb.Items(3).Text = "Caps Lock"
            blnCapsOn = True
        Else
            sb.Items(3).Text = ""
            blnCapsOn = False

        End If

        If blnUnix = True Then
            sb.Items(5).Text = "UNIX"
        Else
            sb.Items(5).Text = "DOS"

        End If
        ' Editors take the main form's font each time they are activated, which replaces any font
        ' chosen earlier through mnuToolsFont_Click.
        txtEdit.Font = frmMain.Font


        Exit Sub
' Failures are shown and also logged through SaveErrorInfo under this handler's name.
L0:
        MsgBox(Err.Description)
        SaveErrorInfo(Err.Description, "", Name, "frmEdit.Activated")


    End Sub

    ''' <summary>
    ''' Form-level shortcuts: Escape goes through the close menu so unsaved changes can be saved, F1
    ''' opens help, F3 opens the find panel, and Ctrl+Home jumps to the top.
    ''' </summary>
    Private Sub frmEdit_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode

            Case Keys.Escape
                mnuCloseEditor_Click(mnuCloseEditor, New System.EventArgs())

            Case Keys.F1
                ' The help file depends on the application title; for Melvolio the topic also
                ' depends on the last three characters of EditFileName.
                Select Case My.Application.Info.Title
                    Case "WinDesc"
                        Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Windesc.chm", HelpNavigator.Topic, "About.htm")
                    Case "Melvolio"
                        Select Case LCase(Microsoft.VisualBasic.Right(EditFileName, 3))

                            Case "abs"
                                Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Melvolio.chm", HelpNavigator.Topic, "Abstracts.htm#viewing_the_abstract_file")

                            Case "lvl"
                                Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Melvolio.chm", HelpNavigator.Topic, "LvlFile.htm#editing_lvl_files")

                            Case "hgz"
                                Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Melvolio.chm", HelpNavigator.Topic, "VertObs.htm#editing_the_bluebook_file")

                            Case Else
                                Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Melvolio.chm", HelpNavigator.Topic, "welcome.htm")
                        End Select

                    Case "DSWorld"
                        Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\DSWorld.chm", HelpNavigator.Topic, "About.htm")
                End Select

            Case Keys.F3
                mnuFind_Click(mnuFind, New System.EventArgs())

            Case Keys.Home
                ' Ctrl+Home puts the caret at index 1, scrolls there and sets the line display to
                ' 1.
                If e.Control Then
                    txtEdit.Select(1, 1)
                    txtEdit.ScrollToCaret()
                    txtEdit.SelectionStart = 1
                    sb.Items(0).Text = "Line  " & "1"
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Allows line breaks, backspace, space, *, -, ., /, digits and capital letters, and raises
    ''' lower-case letters by subtracting 32 ('a' 97 becomes 'A' 65); anything else beeps and is
    ''' dropped unless the mode is AllChar.
    ''' </summary>
    Private Sub frmEdit_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Integer = Asc(e.KeyChar)
        Select Case KeyAscii
            Case 0, 8, 32 'backspace, tab and space
                '' do nothing
            Case 13, 42, 45, 46, 47, 48 To 57, 65 To 90 'return, *, -, ., /, numbers, capital letters
                '' do nothing
            Case 97 To 122 'small letters

                ' Edit, Linebyline, PID and PIDList always upper-case; View does so only while
                ' blnCapsOn is set, and the inner test keeps AllChar letters as typed even with
                ' Caps Lock on.
                If (blnCapsOn = True) Or (EditFileMode = "PIDList") Or (EditFileMode = "Edit") Or (EditFileMode = "PID") Or (EditFileMode = "Linebyline") Then
                    If Not EditFileMode = "AllChar" Then
                        KeyAscii = KeyAscii - 32
                    End If
                End If
                ' In an instance named frmOriginal every letter after the first column is
                ' upper-cased, so only column 1 can take a lower-case letter there.
                If Me.Name = "frmOriginal" And KeyAscii > 96 And GetCurrentCol() > 1 Then
                    KeyAscii = KeyAscii - 32
                End If


            Case Else
                If Not (EditFileMode = "AllChar") Then
                    Beep()
                    KeyAscii = 0
                End If
        End Select
        ' Writing Chr(0) back and setting Handled keeps a rejected key out of the text box.
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Flips the stored Num Lock and Caps Lock flags on each release of those keys instead of
    ''' reading the keyboard again, keeping the status bar in step with the state read in
    ''' frmEdit_Activated.
    ''' </summary>
    Private Sub frmEdit_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp
        Dim KeyCode As Integer = e.KeyCode

        Select Case KeyCode
            Case System.Windows.Forms.Keys.NumLock
                If blnNumLock Then
                    blnNumLock = False
                    sb.Items(2).Text = ""
                Else
                    blnNumLock = True
                    sb.Items(2).Text = "Num Lock"

                End If
            Case System.Windows.Forms.Keys.CapsLock


                If blnCapsOn Then
                    blnCapsOn = False
                    sb.Items(3).Text = ""
                Else
                    blnCapsOn = True
                    sb.Items(3).Text = "Caps Lock"


                End If


        End Select
    End Sub

    Private Sub frmEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        OldCaption = Me.Text
        mnuPaste.Enabled = False
        sb.Items(4).Text = "Insert"
        blnInsert = True

        ' Melvolio shows Recompute here, but frmEdit_Activated runs afterwards and hides it again
        ' except in Linebyline mode for lvl and bok files.
        If My.Application.Info.Title = "Melvolio" Then
            mnuRecomp.Visible = True
        End If

        ' Width is 9 pixels per text column, so 80 columns give 720.
        Me.Width = intColumns * 9

        'to prevent one line text box look awkward
        If intRows = 0 Then
            ' frmEdit_Resize raises any height below 150 to 150, so this small height does not
            ' last.
            Me.Height = 80
        Else
            ' 18 pixels per row plus four rows of margin, capped at 67 rows: 20 rows give 24 * 18
            ' = 432, and anything over 63 gives 1206.
            If intRows <= 63 Then
                Me.Height = (intRows + 4) * 18
            Else
                Me.Height = 67 * 18

            End If
        End If

        ' PIDList takes its saved placement, then a fixed 70 by 400 size is forced regardless of
        ' what LoadFormLocationSize applied.
        If EditFileMode = "PIDList" Then
            LoadFormLocationSize(Me)
            Me.Width = 70
            Me.Height = 400

        End If


    End Sub

    ''' <summary>
    ''' Runs for every close, including Me.Close from the menus. It saves the layout (except for
    ''' PIDList, which saves in frmEdit_Deactivate), re-derives ChangesNotSaved from the text
    ''' length, and asks about saving only in Edit and Linebyline modes.
    ''' </summary>
    Private Sub frmEdit_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Dim rs As Integer
        Dim Cancel As Boolean = False
        Dim UnloadMode As CloseReason = e.CloseReason

        If Not EditFileMode = "PIDList" Then
            SaveFormLocationSize(Me)
        End If


        ' Clears this instance's active flag early; frmEdit_FormClosed clears it again once the
        ' close completes.
        If Me.Name = "frmHisText" Then blnHistTextFormActive = False

        If Not Len(txtEdit.Text) = OrgTextLen Then ChangesNotSaved = True

        If ChangesNotSaved = True Then
            If EditFileMode = "Edit" Or EditFileMode = "Linebyline" Then

                ' Cancel keeps the form open; No lets it close without saving.
                rs = MsgBox("Save Changes?", MsgBoxStyle.YesNoCancel, My.Application.Info.Title)
                If rs = MsgBoxResult.Cancel Then
                    Cancel = True
                    e.Cancel = Cancel
                    Exit Sub
                End If

                If rs = MsgBoxResult.Yes Then
                    mnuSaveFile_Click(mnuSaveFile, New System.EventArgs())
                    ' A cancelled save dialog or a failed save leaves ChangesNotSaved set: the form stays open.
                    Cancel = ChangesNotSaved
                End If

            End If
        End If
        e.Cancel = Cancel
    End Sub
    Private Sub frmEdit_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        On Error Resume Next

        ' Height never drops below 150 pixels, whatever a caller or Load sets.
        If Me.Height < 150 Then Me.Height = 150

        With txtEdit
            If Me.ClientRectangle.Height > 21 Then 'can be minimized
                ' The text box fills the space between menu and status bar, minus the find panel
                ' when open, which is pinned 129 pixels above the client bottom; client areas of
                ' 21 pixels or less are skipped.
                If fraSearchNReplace.Visible = True Then

                    .Height = Me.ClientRectangle.Height - (sb.Height + MainMenu1.Height + fraSearchNReplace.Height)
                    fraSearchNReplace.Top = Me.ClientRectangle.Height - 129


                Else

                    .Height = Me.ClientRectangle.Height - (sb.Height + MainMenu1.Height)

                End If
            End If

        End With

    End Sub
    ''' <summary>
    ''' Clears the global flag for whichever named instance is closing, marking it as no longer
    ''' active.
    ''' </summary>
    Private Sub frmEdit_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Select Case Me.Name

            Case "frmErrors"
                blnErrFormActive = False

            Case "frmHisText"
                blnHistTextFormActive = False

            Case "frmDiscrep"
                blnDiscrepFormActive = False

            Case "frmWebRec"
                blnWebRecFormActive = False

        End Select

    End Sub
    ''' <summary>
    ''' Offers to save in every mode except View, a wider set than frmEdit_FormClosing's Edit and
    ''' Linebyline. Cancel, or a save that leaves ChangesNotSaved set, keeps the form open;
    ''' otherwise the flag is cleared before Close.
    ''' </summary>
    Public Sub mnuCloseEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCloseEditor.Click
        Dim MResult As Integer

        If Not Len(txtEdit.Text) = OrgTextLen Then ChangesNotSaved = True

        If ChangesNotSaved = True And Not EditFileMode = "View" Then

            MResult = MsgBox("Save Changes?", MsgBoxStyle.YesNoCancel, My.Application.Info.Title)
            If MResult = MsgBoxResult.Cancel Then Exit Sub
            If MResult = MsgBoxResult.Yes Then
                mnuSaveFile_Click(mnuSaveFile, New System.EventArgs())
                If ChangesNotSaved Then Exit Sub
            End If
        End If
        ChangesNotSaved = False
        Me.Close()
    End Sub
    ''' <summary>
    ''' Does nothing without a selection. Afterwards Cut and Copy are disabled and Paste enabled
    ''' until the next paste; assigning 0 and 1 converts to False and True.
    ''' </summary>
    Public Sub mnuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopy.Click, CopyToolStripMenuItem.Click

        If Len(txtEdit.SelectedText) = 0 Then
            Exit Sub
        End If
        'clipboard must be cleared before can use it
        My.Computer.Clipboard.Clear()
        My.Computer.Clipboard.SetText(txtEdit.SelectedText)
        mnuCut.Enabled = 0
        mnuCopy.Enabled = 0
        mnuPaste.Enabled = 1
    End Sub
    ''' <summary>
    ''' Puts the selection on the clipboard, removes it from the text and leaves the caret where the
    ''' selection began.
    ''' </summary>
    Public Sub mnuCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCut.Click, CutToolStripMenuItem.Click
        Dim intSelectionStart As Integer
        If Len(txtEdit.SelectedText) = 0 Then
            Exit Sub
        End If
        My.Computer.Clipboard.Clear()
        strLastDTxt = txtEdit.Text
        intSelectionStart = txtEdit.SelectionStart
        My.Computer.Clipboard.SetText(txtEdit.SelectedText)
        txtEdit.SelectedText = ""
        ChangesNotSaved = True
        txtEdit.SelectionStart = intSelectionStart
        mnuCut.Enabled = 0
        mnuCopy.Enabled = 0
        mnuPaste.Enabled = 1

    End Sub

    ''' <summary>
    ''' Deletes the selected text, normally a whole line including its line feed as chosen by
    ''' txtEdit_Click in Linebyline mode, and puts it on the clipboard with CRLF pairs removed.
    ''' </summary>
    Public Sub mnuDelLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelLine.Click
        Dim slin As String = ""
        Dim linenum As Integer

        On Error Resume Next

        strLastDTxt = txtEdit.Text
        If txtEdit.SelectedText = "" Then
            MsgBox("No data selected!")
            Exit Sub

        End If

        slin = txtEdit.SelectedText
        If slin Is Nothing Then
            MsgBox("No data selected!")
            Exit Sub

        End If

        slin = Replace(slin, vbCrLf, "")

        My.Computer.Clipboard.SetText(slin)

        linenum = txtEdit.SelectionStart
        txtEdit.SelectedText = ""
        ChangesNotSaved = True
        ' For lvl files frmMain.RenumLines runs after the removal.
        If LCase(Microsoft.VisualBasic.Right(EditFileName, 3)) = "lvl" Then frmMain.RenumLines()
        ' The caret returns to the deleted line's start only when that index still lies inside the
        ' shortened text.
        If linenum < Len(txtEdit.Text) Then txtEdit.SelectionStart = linenum
    End Sub

    ''' <summary>
    ''' Hands the current line to frmMain.SetupEditor with a file-type key; GetCurrentLine also
    ''' stores the line in gblCurrentLine before that call.
    ''' </summary>
    Public Sub mnuEditLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditLine.Click
        Dim editext As String = ""
        On Error Resume Next

        editext = Path.GetExtension(EditFileName)
        sb.Items(0).Text = "Line  " & GetCurrentLine().ToString()
        'now, edit
        If LCase(Microsoft.VisualBasic.Left(EditFileName, 5)) = "bfile" Then
            ' Names starting with bfile, and the extensions .final and .86, are all passed on as
            ' .bfl.
            editext = ".bfl"

        ElseIf LCase(editext) = ".final" Then
            editext = ".bfl"
        ElseIf LCase(editext) = ".86" Then
            editext = ".bfl"
        End If

        frmMain.SetupEditor(editext)
    End Sub

    Public Sub mnuFilePrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePrint.Click
        Dim prntstring As String = ""
        Dim i As Integer

        On Error GoTo L0

        If txtEdit.SelectionLength > 0 Then
            prntstring = txtEdit.SelectedText
        Else
            prntstring = txtEdit.Text
        End If

        'done to accommodate (when scrolling the text, CR/LF = vbLF only)...
        If InStr(prntstring, vbLf) > 0 And InStr(prntstring, vbCr) = 0 Then
            prntstring = Replace(prntstring, vbLf, vbCrLf)
        End If

        ' FreeFile supplies an unused file number for the FileOpen, Print and FileClose calls.
        i = FreeFile()

        ' The text goes through the temporary file PFile.tmp in gblAppDataFolder, which is
        ' overwritten on every print and then sent to PrintFile.
        FileOpen(i, gblAppDataFolder & "PFile.tmp", OpenMode.Output)
        Print(i, prntstring)
        FileClose(i)
        PrintFile(gblAppDataFolder & "PFile.tmp")

        Exit Sub
L0:
        ' FileClose without arguments closes every file opened with FileOpen, releasing the temp
        ' file if the failure came while it was open.
        FileClose()
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Print File From Edit Form")

        SaveErrorInfo(Err.Description, "", Name, "mnuFiliePrint.Click")


    End Sub
    ''' <summary>
    ''' Opens the find panel; the text box is shrunk to make room only when the client area is
    ''' taller than 167 pixels.
    ''' </summary>
    Public Sub mnuFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFind.Click
        On Error Resume Next

        fraSearchNReplace.Visible = True

        'move the textbox towards top
        If Me.ClientRectangle.Height > 167 Then
            txtEdit.Height = Me.ClientRectangle.Height - (sb.Height + MainMenu1.Height + fraSearchNReplace.Height)
            fraSearchNReplace.Top = Me.ClientRectangle.Height - 129
        End If


    End Sub
    Public Sub mnuInsLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsLine.Click
        frmMain.InsertLine()
    End Sub
    ''' <summary>
    ''' Inserts the clipboard text over the selection and reverses the enable pattern left by copy
    ''' and cut.
    ''' </summary>
    Public Sub mnuPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPaste.Click, PasteToolStripMenuItem.Click
        strLastDTxt = txtEdit.Text

        txtEdit.SelectedText = My.Computer.Clipboard.GetText()
        ChangesNotSaved = True

        mnuCut.Enabled = 1
        mnuCopy.Enabled = 1
        mnuPaste.Enabled = 0

    End Sub

    ''' <summary>
    ''' Same temp-file printing as mnuFilePrint_Click, but only for a non-empty selection and
    ''' without the LF-to-CRLF conversion.
    ''' </summary>
    Public Sub mnuPrintSelText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintSelText.Click
        Dim prntstring As String = ""
        Dim i As Integer

        On Error GoTo L0

        If txtEdit.SelectionLength > 0 Then
            prntstring = txtEdit.SelectedText
        Else
            Exit Sub
        End If

        i = FreeFile()

        FileOpen(i, gblAppDataFolder & "PFile.tmp", OpenMode.Output)
        Print(i, prntstring)
        FileClose(i)
        PrintFile(gblAppDataFolder & "PFile.tmp")

        Exit Sub
L0:
        FileClose()
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Print Selected Text")
        SaveErrorInfo(Err.Description, "", Name, "mnuPrintSelText.Click")

    End Sub

    ''' <summary>
    ''' Splits the text into lines on LF, lets Recompute rewrite them in place and joins them back;
    ''' a line that Recompute extends with an extra LF becomes two lines in the result.
    ''' </summary>
    Public Sub mnuRecomp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRecomp.Click

        On Error GoTo L0
        Dim sData() As String
        sData = Split(txtEdit.Text, vbLf)
        Recompute(EditFileName, sData)
        txtEdit.Text = Join(sData, vbLf)

        Exit Sub
L0:
        FileClose()
        MsgBox(Err.Description)

        SaveErrorInfo(Err.Description, "", Name, "mnuRecomp.Click")

    End Sub


    ''' <summary>
    ''' Walks fixed-width records of 104 columns keyed by their first character: B starts a group
    ''' and clears the totals, O lines adjust Dm, S lines are renumbered and accumulated, and E
    ''' lines are rewritten with the group's count, sums and averages. arrdata is changed in place.
    ''' </summary>
    Public Sub Recompute(EditFileName As String, ByRef arrdata() As String)
        Dim Dm As Double
        Dim L As Double
        Dim N1 As Double
        Dim N2 As Double
        Dim N3 As Double
        Dim D1 As Double
        Dim M1 As Double
        Dim i As Integer
        Dim NoOfSyn As Integer
        Dim cs As Double
        Dim nf As Double
        Dim nbar As Double
        Dim fbar As Double
        Dim d As Double
        Dim a As Double
        Dim f As Double
        Dim d11 As Double
        Dim sNetData As String = ""
        Dim c1 As Double
        Dim c2 As Double
        Dim k As Double
        Dim An As Double
        Dim ano As Double
        Dim aFB As Double

        For i = LBound(arrdata) To UBound(arrdata)
            ' Short lines are padded so every Mid below reads inside the string; longer lines are
            ' cut to 104 unless they start with P.
            If Len(arrdata(i)) < 104 Then
                arrdata(i) = arrdata(i) & Space(104 - Len(arrdata(i)))
            ElseIf Not Microsoft.VisualBasic.Left(arrdata(i), 1) = "P" Then
                arrdata(i) = Microsoft.VisualBasic.Left(arrdata(i), 104)

            End If
            Select Case Microsoft.VisualBasic.Left(arrdata(i), 1)
                Case "B"
                    ' B starts a new group by clearing the running totals.
                    NoOfSyn = 0
                    d = 0#
                    a = 0#
                    nf = 0#
                    N1 = 0#
                    N2 = 0#
                    N3 = 0#
                    Dm = 0#
                    An = 0#
                    ano = 0#
                    aFB = 0#
                    f = 0#
                    M1 = 0#

                Case "O"
                    ' Two signed contributions: the value in columns 8-15 is subtracted when
                    ' column 25 is A and added when it is B, while the value in columns 32-39 uses
                    ' column 49 with the opposite signs; zero values are skipped.
                    If Val(Mid(arrdata(i), 8, 8)) <> 0 Then
                        If Mid(arrdata(i), 25, 1) = "A" Then
                            Dm = Dm - Val(Mid(arrdata(i), 8, 8))
                        ElseIf Mid(arrdata(i), 25, 1) = "B" Then
                            Dm = Dm + Val(Mid(arrdata(i), 8, 8))
                        End If

                    End If

                    If Val(Mid(arrdata(i), 32, 8)) <> 0 Then
                        If Mid(arrdata(i), 49, 1) = "A" Then
                            Dm = Dm + Val(Mid(arrdata(i), 32, 8))
                        ElseIf Mid(arrdata(i), 49, 1) = "B" Then
                            Dm = Dm - Val(Mid(arrdata(i), 32, 8))
                        End If

                    End If

                Case "S"
                    ' Fields read from each S line: cs 5-12, a 22-26, f 27-34, nf 44-48, nbar
                    ' 50-54, d11 56-60, fbar 100-104; a, nf, nbar, d11 and fbar are summed over
                    ' the group.
                    NoOfSyn = NoOfSyn + 1
                    cs = Val(Mid(arrdata(i), 5, 8))

                    a = a + Val(Mid(arrdata(i), 22, 5))

                    f = Val(Mid(arrdata(i), 27, 8))

                    nf = nf + Val(Mid(arrdata(i), 44, 5))


                    nbar = Val(Mid(arrdata(i), 50, 5))
                    N1 += nbar


                    fbar = Val(Mid(arrdata(i), 100, 5))
                    N2 = N2 + fbar

                    d11 = Val(Mid(arrdata(i), 56, 5))

                    N3 = N3 + d11


                    'renumber
                    arrdata(i) = "S" & Fmt(NoOfSyn, "##0") & Mid(arrdata(i), 5)
                    ' Columns 1-4 have just been replaced by S plus the formatted running count.
                    ' When columns 79 and 87 both hold a decimal point, D1 and M1 are read and Dm
                    ' gains the mean of both differences: cs 10.5, f 2.0, D1 3.0, M1 1.0 give (8.5
                    ' + 2.0) / 2 = 5.25; otherwise Dm gains cs - f.
                    If Mid(arrdata(i), 79, 1) = "." And Mid(arrdata(i), 87, 1) = "." Then
                        D1 = Val(Mid(arrdata(i), 78, 7))
                        M1 = Val(Mid(arrdata(i), 86, 7))
                        Dm = Dm + (cs - f + D1 - M1) / 2
                    Else
                        Dm = Dm + (cs - f)
                    End If

                    ' Odd-numbered S lines add cs - f to An and D1 - M1 to ano, and even ones swap
                    ' them: differences 8.5/2.0 then 7.0/1.5 give An 10.0 and ano 9.0; aFB sums cs
                    ' - f over all S lines.
                    If NoOfSyn Mod 2 = 1 Then
                        An = An + cs - f
                        ano = ano + D1 - M1
                    Else
                        An = An + D1 - M1
                        ano = ano + cs - f
                    End If

                    aFB = aFB + cs - f

                Case "E"
                    ' With a 120.0 and nf 20.0, d is 100.0 and L is 140.0.
                    d = a - nf  'Disp
                    L = a + nf  'Length
                    ' Averages over the group's S lines; with no S line NoOfSyn is 0 and these
                    ' Double divisions give NaN or infinity rather than an error.
                    c1 = N1 / NoOfSyn
                    c2 = N2 / NoOfSyn
                    k = N3 / NoOfSyn
                    sNetData = arrdata(i) 'Data in the net line (Line1) of the AVE E line

                    ' The first 48 columns of the E line are kept, followed by the count, d, L and
                    ' Dm, each formatted by Fmt and separated by spaces.
                    arrdata(i) = Microsoft.VisualBasic.Left(sNetData, 48) & Fmt(NoOfSyn, "##0") & " " & Fmt(d, "##0.0") & " " & Fmt(L, "###0.0") & " " & Fmt(Dm, "###0.00000") & " "

                    ' nbar, d11 and fbar hold the last S line's values, not the sums. When either
                    ' of the first two is non-zero, c1 and k are written and the tail from column
                    ' 89 is kept, and c2 overwrites columns 93-97 only if fbar is non-zero;
                    ' otherwise the original tail from column 77 is appended.
                    If nbar <> 0 Or d11 <> 0 Then
                        arrdata(i) = arrdata(i) & Fmt(c1, "##0.0") & " " & Fmt(k, "##0.0") & " " & Mid(sNetData, 89)

                        If fbar <> 0 Then
                            Mid(arrdata(i), 93, 5) = Fmt(c2, "##0.0")
                        End If
                    Else
                        arrdata(i) = arrdata(i) & Mid(sNetData, 77)
                    End If

                    ' For bok files whose current M1 is above zero, an extra line with the An, ano
                    ' and aFB totals is appended after an LF.
                    If LCase(Microsoft.VisualBasic.Right(EditFileName, 3)) = "bok" And M1 > 0.0# Then
                        arrdata(i) = arrdata(i) & vbLf & "N BF = " & An.ToString("###0.00000")
                        arrdata(i) = arrdata(i) & "  FB = " & ano.ToString("###0.00000")
                        arrdata(i) = arrdata(i) & "  aFB = " & aFB.ToString("###0.00000")

                    End If
            End Select
        Next i
    End Sub

    ''' <summary>
    ''' If the save is cancelled or fails, ChangesNotSaved stays set, so Close can make
    ''' frmEdit_FormClosing ask again in Edit and Linebyline modes.
    ''' </summary>
    Public Sub mnuSaveAndExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAndExit.Click
        mnuSaveFile_Click(mnuSaveFile, New System.EventArgs())
        Me.Close()
    End Sub
    ''' <summary>
    ''' Writes the text under a name chosen in SFD1 and makes that name the new EditFileName;
    ''' ChangesNotSaved and OrgTextLen are left unchanged.
    ''' </summary>
    Public Sub mnuSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAs.Click
        Dim result As DialogResult
        Dim strText As String = ""
        Dim buf As String = ""
        Dim extn As String = Path.GetExtension(EditFileName)

        On Error GoTo L0
        With SFD1
            .Title = "Save File As..."
            .InitialDirectory = CurDir()
            .FileName = EditFileName
            ' Text containing Retrieval Date is offered as .dat; an extension longer than four
            ' characters including the dot, such as .final, gets only the all-files filter.
            If InStr(1, txtEdit.Text, "Retrieval Date") > 0 Then
                .DefaultExt = "dat"
                .Filter = "dat (*.dat)|*.dat"
            Else
                If Len(extn) > 4 Then
                    .Filter = "all files (*.*)|*.*"
                Else
                    .DefaultExt = "txt"
                    .Filter = "txt (*.txt)|*.txt|all files (*.*)|*.*"
                End If
            End If
            result = .ShowDialog()
            If result = Windows.Forms.DialogResult.OK Then
                EditFileName = .FileName
            Else
                Exit Sub
            End If
        End With
        strText = txtEdit.Text

        ' UNIX keeps LF only by stripping every CR; otherwise text without any CR has each LF
        ' expanded to CRLF, and text already holding CR is written as it is.
        If blnUnix = True Then
            strText = Replace(strText, vbCr, "")

        Else
            If InStr(strText, vbCr) = 0 Then

                strText = Replace(strText, vbLf, vbCrLf)
            End If
        End If

        ' STF writes the file and returns any error text in buf; empty buf means success,
        ' otherwise execution falls into the error block, which shows and logs it.
        STF(SFD1.FileName, strText, buf)

        If buf = "" Then Exit Sub
L0:
        FileClose()
        MsgBox(Err.Description & vbCrLf & buf, MsgBoxStyle.Exclamation, "File Save As")
        SaveErrorInfo(Err.Description, buf, Name, "mnuSaveAs.Click")

    End Sub
    ''' <summary>
    ''' Writes txtEdit to EditFileName, asking for a name first when there is none. A cancelled
    ''' dialog or an error returns with ChangesNotSaved still set, which the close paths check to
    ''' keep the form open.
    ''' </summary>
    Public Sub mnuSaveFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveFile.Click
        Dim result As DialogResult
        Dim thiscap As String = ""
        Dim i As Integer
        Dim initdir As String = ""
        Dim strText As String = ""

        On Error GoTo L0

        ' The start folder comes from the stored LastDesDirectory setting, falling back to c:\
        ' when that folder no longer exists.
        initdir = GetSetting(My.Application.Info.Title, "Settings", "LastDesDirectory", "")
        'If Not File Exists and no name is given - prompt for the file name
        If InStr(1, EditFileName, vbCrLf) > 0 Or EditFileName = "" Then
            With SFD1
                If Directory.Exists(initdir) = True Then
                    .InitialDirectory = initdir
                Else
                    .InitialDirectory = "c:\"
                End If
                .Filter = "All Files (*.*)|*.*"
                .Title = "Save File As..."
                .DefaultExt = "txt"


                result = .ShowDialog

                If result <> Windows.Forms.DialogResult.OK Then Exit Sub
                EditFileName = .FileName
            End With
        End If


        'overwrite any existing file without asking
        'the old file is sent to the recycle bin
        If File.Exists(EditFileName) And txtEdit.Text <> "" Then
            ' The existing file goes to the recycle bin, showing only error dialogs; this happens
            ' only when there is text to write, so an empty editor never removes the file.
            FileIO.FileSystem.DeleteFile(EditFileName, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
        End If

        If txtEdit.Text <> "" Then
            'file is recreated here
            i = FreeFile()
            FileOpen(i, EditFileName, OpenMode.Output)
            ' UNIX turns CRLF into LF. DOS first strips every CR and then turns every LF into
            ' CRLF, so mixed input such as a CRLF b LF c becomes a CRLF b CRLF c.
            If blnUnix = True Then
                Print(i, Replace(txtEdit.Text, vbCrLf, vbLf))
            Else
                strText = txtEdit.Text
                strText = Replace(strText, vbCr, "")
                strText = Replace(strText, vbLf, vbCrLf)
                Print(i, strText)
            End If
            FileClose(i)
            ' After the write, frmMain.UpdateFiles runs, the caption reports the save and the
            ' length baseline moves to the saved text.
            frmMain.UpdateFiles()
            Me.Text = "File Editor     " & "Changes Saved!"
            OrgTextLen = Len(txtEdit.Text)

        Else
            ' With empty text nothing is written or deleted, yet ChangesNotSaved is still cleared
            ' below.
            MsgBox("No data to save!")
        End If

        ChangesNotSaved = False
        Exit Sub

L0:
        MsgBox(Err.Description & vbCrLf & thiscap, MsgBoxStyle.OkOnly, "Save File")

    End Sub
    ''' <summary>
    ''' Uses the font dialog owned by frmMain, so its last choice is shared across editor windows.
    ''' </summary>
    Public Sub mnuToolsFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsFont.Click
        On Error GoTo L0
        Dim result As DialogResult = frmMain.FtD1.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            txtEdit.Font = frmMain.FtD1.Font
        End If


        Exit Sub
L0:
        MsgBox(Err.Description)
        SaveErrorInfo(Err.Description, "", Name, "mnuToolsFont.Click")

    End Sub


    Public Sub mnuToolsSort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsSort.Click
        Dim sortstring As String = ""
        Dim sortfld As Short
        Dim sData() As String

        On Error GoTo L0

        ' Val turns non-numeric input into 0, which skips the sort; a value beyond the Short range
        ' raises an overflow handled at L0.
        sortfld = CShort(Val(InputBox("Enter sort column:", "Sort report", "1")))

        If sortfld > 0 Then
            sData = Split(txtEdit.Text, vbLf)
            ' SortStringList reorders sData in place by the given column before it is joined back
            ' with LF.
            SortStringList(sData, sortfld)
            txtEdit.Text = Join(sData, vbLf)
            ChangesNotSaved = True
        End If

        Exit Sub
L0:
        FileClose()

        MsgBox(Err.Description & vbCrLf & sortstring)
        SaveErrorInfo(Err.Description, sortstring, Name, "mnuToolsSort.Click")


    End Sub
    ''' <summary>
    ''' Undoes the last edit and then clears the undo buffer, so only one level is available; Redo
    ''' is enabled for that one step.
    ''' </summary>
    Public Sub mnuUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUndo.Click


        'may generate an error here, but it is irrelavent!!!

        On Error Resume Next
        If txtEdit.CanUndo Then

            txtEdit.Undo()
            txtEdit.ClearUndo()
            mnuUndo.Enabled = False
            mnuRedo.Enabled = True
        End If
    End Sub
    Public Sub pmnuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pmnuCopy.Click
        mnuCopy_Click(mnuCopy, New System.EventArgs())
    End Sub
    Public Sub pmnuCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pmnuCut.Click
        mnuCut_Click(mnuCut, New System.EventArgs())
    End Sub
    Public Sub pmnuDeleteLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pmnuDeleteLine.Click
        mnuDelLine_Click(mnuDelLine, New System.EventArgs())
    End Sub
    Public Sub pmnuEditLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pmnuEditLine.Click
        mnuEditLine_Click(mnuEditLine, New System.EventArgs())
    End Sub
    Public Sub pmnuInsertLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pmnuInsertLine.Click
        mnuInsLine_Click(mnuInsLine, New System.EventArgs())
    End Sub
    Public Sub pmnuPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pmnuPaste.Click
        mnuPaste_Click(mnuPaste, New System.EventArgs())
    End Sub
    ''' <summary>
    ''' Linebyline mode selects the whole clicked line for the line menus, PID mode returns a valid
    ''' selected PID as the dialog result, and the other modes update the line and column display
    ''' and restart Find Next just after the caret.
    ''' </summary>
    Private Sub txtEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles txtEdit.Click

        Dim Linestartind As Integer
        Dim LineLen As Integer
        Dim slin As String = ""
        Dim intLine As Integer
        Dim intCol As Integer

        On Error Resume Next
        If EditFileMode = "Linebyline" Then
            Linestartind = txtEdit.SelectionStart
            ' A caret at index 0 selects nothing.
            If Linestartind > 0 Then
                ' Example: text AB LF CD LF EF with the caret at index 4: InStr from 1-based 4
                ' finds the LF at 6, InStrRev back from 4 finds the LF at 3, and selecting from
                ' index 3 for 6 - 3 characters gives CD plus its line feed.
                LineLen = InStr(Linestartind, txtEdit.Text, vbLf)
                Linestartind = InStrRev(txtEdit.Text, vbLf, Linestartind)
                ' On the last line no LF follows, so the end becomes the text length: caret 7 in
                ' the same text gives start 6 and length 8 - 6 = 2, selecting EF.
                If LineLen = 0 And Linestartind > 0 Then
                    LineLen = Len(txtEdit.Text)
                ElseIf LineLen < Linestartind Then
                    ' An end found before the start leaves the selection alone and shows a
                    ' message.
                    MsgBox("Text problem in this line")
                    Exit Sub
                End If
                LineLen = LineLen - Linestartind
                txtEdit.SelectionStart = Linestartind
                txtEdit.SelectionLength = LineLen
                slin = txtEdit.SelectedText
                ' A line beginning with a space has its selection moved one character earlier.
                If Microsoft.VisualBasic.Left(slin, 1) = " " Then
                    txtEdit.SelectionStart = Linestartind - 1
                    txtEdit.SelectionLength = LineLen
                End If
                mnuInsLine.Enabled = 1
                mnuDelLine.Enabled = 1
                mnuEditLine.Enabled = 1
            End If

        ElseIf EditFileMode = "PID" Then

            slin = txtEdit.SelectedText

            ' A valid PID selection ends the dialog with the PID in Tag; any other selection is
            ' ignored.
            If isValidPID(slin) Then
                Me.Tag = slin
                Me.Hide()

            End If
        Else
            intLine = GetCurrentLine()
            intCol = GetCurrentCol()
            sb.Items(0).Text = "Line  " & Str(intLine)
            sb.Items(1).Text = "Col  " & Str(intCol)

            ' Find Next searches from 1-based lngStart + 1, which is one character after the
            ' caret.
            lngStart = txtEdit.SelectionStart + 1

        End If
    End Sub

    Private Sub txtEdit_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txtEdit.DoubleClick
        ' Runs Edit Line on the line that the preceding click selected.
        mnuEditLine.PerformClick()
    End Sub

    Private Sub txtEdit_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtEdit.KeyDown
        Dim lngNumChar As Integer    'for new line

        On Error Resume Next


        Select Case e.KeyCode
            Case Keys.Insert


            Case Keys.Delete
                If Len(txtEdit.SelectedText) > 0 Then
                    lngNumChar = Len(txtEdit.SelectedText)
                    txtEdit.Text.Remove(1, lngNumChar)
                End If

            Case Keys.V


        End Select

    End Sub

    ''' <summary>
    ''' Escape closes through the close menu, Insert flips the Insert/Overwrite label, F3 repeats
    ''' Find Next, and every other key, navigation keys included, sets ChangesNotSaved; line and
    ''' column are refreshed except after Escape.
    ''' </summary>
    Private Sub txtEdit_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtEdit.KeyUp

        Dim intColumn As Integer
        Dim intLine As Integer
        On Error Resume Next

        'N.B.: KeyDown event captures the events for all but not the alphanumeric keys
        'whereas the KeyUp event captures ALL keys
        If e.KeyCode = Keys.Escape Then
            mnuCloseEditor.PerformClick()
            Exit Sub

        ElseIf e.KeyCode = Keys.Insert Then

            If blnInsert = True Then
                blnInsert = False
                sb.Items(4).Text = "Overwrite"
            Else
                blnInsert = True
                sb.Items(4).Text = "Insert"
            End If

        ElseIf e.KeyCode = Keys.F3 Then
            cmdFindNext.PerformClick()
        Else
            ChangesNotSaved = True

        End If

        intLine = GetCurrentLine()
        intColumn = GetCurrentCol()
        sb.Items(0).Text = "Line  " & Str(intLine)
        sb.Items(1).Text = "Col  " & Str(intColumn)

    End Sub


    Private Sub txtEdit_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles txtEdit.MouseUp
        Dim ButtonPressed As Integer
        Dim lintSelectLen As Integer


        ' MouseButtons.Left is &H100000 and Right &H200000, so dividing by &H100000 yields 1 or 2,
        ' and 2 opens ContextMenuStrip1 at the pointer.
        ButtonPressed = e.Button \ &H100000
        ' Called for its effect of updating gblCurrentLine.
        GetCurrentLine()
        If ButtonPressed = 2 Then
            ContextMenuStrip1.Show(txtEdit, e.X, e.Y)

        Else

            lintSelectLen = Len(txtEdit.SelectedText)
            sb.Items(6).Text = "Sel:" + lintSelectLen.ToString
        End If

    End Sub

    ''' <summary>
    ''' Sizes and places the form inside the working area of the screen it is on; a request that
    ''' does not fit is clamped to the full working width or height.
    ''' </summary>
    Public Sub SizeForm(ByVal intwidth As Integer, ByVal intHeight As Integer, ByVal blnRt As Boolean, ByVal blnCenterHeight As Boolean, Optional ByVal blnWordWrap As Boolean = False)

        Dim ScreenConfig As System.Windows.Forms.Screen


        ScreenConfig = System.Windows.Forms.Screen.FromControl(Me)


        'adjust the width
        If intwidth + 20 < ScreenConfig.WorkingArea.Width Then
            ' Adds 20 pixels of width when the requested height is larger than the working area
            ' and will be clamped below.
            If intHeight > ScreenConfig.WorkingArea.Height Then
                intwidth = intwidth + 20
            End If
            'sometimes word wrap forces scrooling
            If Not blnWordWrap Then Me.Width = intwidth

            ' blnRt lines the right edge up with the working area's right edge; otherwise the form
            ' is centred horizontally.
            If blnRt Then
                Me.Left = ScreenConfig.WorkingArea.X + ScreenConfig.WorkingArea.Width - intwidth
            ElseIf Not blnRt Then
                Me.Left = ScreenConfig.WorkingArea.X + (ScreenConfig.WorkingArea.Width - intwidth) \ 2

            End If
        Else
            Me.Width = ScreenConfig.WorkingArea.Width
            Me.Left = ScreenConfig.WorkingArea.X
        End If

        'adjust the height
        If intHeight < ScreenConfig.WorkingArea.Height Then
            Me.Height = intHeight
            If blnCenterHeight Then
                Me.Top = (ScreenConfig.WorkingArea.Height - intHeight) \ 2

            ElseIf ScreenConfig.WorkingArea.Height - intHeight > Me.Top Then
                ' Without centring, the form is moved down until its bottom meets the working
                ' area's bottom whenever its top lies above that point: a 600-pixel form in a
                ' 1000-pixel area gets Top 400.
                Me.Top = ScreenConfig.WorkingArea.Height - intHeight
            End If
        Else
            Me.Height = ScreenConfig.WorkingArea.Height
            Me.Top = ScreenConfig.WorkingArea.Y
        End If

    End Sub

    ''' <summary>
    ''' Counts one character per line break, the 1 added for each line. Example: lines AB, CDE, F
    ''' and input 2 give 3 + 4 = 7; the caret goes to 6, the end of CDE, to scroll it into view,
    ''' then to 7 - 3 - 1 = 3, the start of CDE.
    ''' </summary>
    Private Sub btnGotoLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGotoLine.Click, mnuGotoLine.Click
        Dim i As Integer
        Dim lenstring As Integer
        Dim arrstring() As String
        Dim linenum As Integer

        On Error Resume Next
        'gets lines in arrstring using the carriage return /line feed as delimeter
        arrstring = txtEdit.Lines

        linenum = CInt(Val(InputBox("Enter line number:")))

        ' Numbers past the last line are ignored.
        If linenum > arrstring.Length Then
            Exit Sub

        End If

        For i = 0 To linenum - 1
            'add 1 for the line break of each line
            lenstring = lenstring + arrstring(i).Length + 1
        Next i

        txtEdit.Select(lenstring - 1, 0)
        'makes selection visible
        txtEdit.ScrollToCaret()
        txtEdit.SelectionStart = lenstring - arrstring(i - 1).Length - 1
        sb.Items(0).Text = "Line  " & Str(linenum)

    End Sub
    Private Sub mnuPUEditLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPUEditLine.Click
        mnuEditLine.PerformClick()
    End Sub

    Private Sub mnuPUInsertLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPUInsertLine.Click
        mnuInsLine.PerformClick()
    End Sub

    Private Sub mnuPUDeleteLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPUDeleteLine.Click
        mnuDelLine.PerformClick()
    End Sub

    Private Sub mnuPUPrintSelText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPUPrintSelText.Click
        mnuPrintSelText.PerformClick()
    End Sub

    Private Sub mnuPUGoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPUGoto.Click
        mnuGotoLine.PerformClick()
    End Sub
    Private Sub mnuRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRedo.Click
        'may generate an error here, but it is irrelavent!!!

        On Error Resume Next
        ' Redo is allowed once, then disabled until the next undo.
        If txtEdit.CanRedo = True Then

            txtEdit.Redo()

            mnuRedo.Enabled = False
        End If
    End Sub


    Private Sub txtEdit_TextChanged(sender As Object, e As EventArgs) Handles txtEdit.TextChanged
        ' Any text change, including ones made by code, re-enables Undo.
        mnuUndo.Enabled = True
    End Sub

    Private Sub mnuSendTroubleRpt_Click(sender As Object, e As EventArgs) Handles mnuSendTroubleRpt.Click
        DlgTrouble.ShowDialog()

    End Sub

    Private Sub WrapTextToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuWrapText.Click
        ' The menu caption always names the mode that the next click switches to.
        If txtEdit.WordWrap = True Then
            txtEdit.WordWrap = False
            mnuWrapText.Text = "Wrap Text"
        Else
            txtEdit.WordWrap = True
            mnuWrapText.Text = "Scroll Text"
            txtEdit.BackColor = Drawing.Color.White

        End If
    End Sub
    Private Sub txtEdit_MouseMove(sender As Object, e As MouseEventArgs) Handles txtEdit.MouseMove
        Dim lintSelectLen As Integer

        On Error Resume Next
        ' Shows the live selection length while the pointer moves; MouseUp writes the same count
        ' with a Sel: prefix.
        lintSelectLen = Len(txtEdit.SelectedText)
        sb.Items(6).Text = lintSelectLen.ToString

    End Sub

    ''' <summary>
    ''' Image links have the six characters after PID= or pid= taken as a PID, stored in Desc.Pid
    ''' when valid, before frmMain.ShowPhoto handles the link; datasheet links open in frmBrowser.
    ''' InStr compares case-sensitively here, which is why the two spellings are tested separately.
    ''' </summary>
    Private Sub txtEdit_LinkClicked(sender As Object, e As System.Windows.Forms.LinkClickedEventArgs) Handles txtEdit.LinkClicked

        Dim sTemp As String = ""
        Dim i As Integer
        Dim strParam As String = ""

        On Error GoTo L0


        If InStr(e.LinkText, "get_image.prl?") > 0 Then
            i = InStr(e.LinkText, "PID=")
            ' i points at the P of PID=, so i + 4 is the first character after the equals sign.
            strParam = Mid(e.LinkText, i + 4, 6)
            If isValidPID(strParam) Then
                Desc.Pid = strParam
            End If

            frmMain.ShowPhoto(e, sTemp)

        ElseIf InStr(e.LinkText, "/OPUS/getimage?") > 0 Then
            i = InStr(e.LinkText, "pid=")
            strParam = Mid(e.LinkText, i + 4, 6)
            If isValidPID(strParam) Then
                Desc.Pid = strParam
            End If
            frmMain.ShowPhoto(e, sTemp)

        ElseIf InStr(e.LinkText, "/OPUS/getDatasheet.jsp?") > 0 Then

            frmBrowser.Name = "frmBrowser"
            frmBrowser.Text = "OPUS"
            frmBrowser.StartingAddress = e.LinkText
            Desc.Pid = Desc.Pid
            frmBrowser.Show()

        End If

        ' Non-empty sTemp falls through into the error block, where it is shown and logged.
        If sTemp = "" Then Exit Sub
L0:
        FileClose()

        MsgBox(Err.Description & vbCrLf & sTemp)
        SaveErrorInfo(Err.Description, sTemp, Name, "txtEdit_LinkClicked")

    End Sub

    Private Sub pnlOkCancel_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlOkCancel.Resize
        ' Splits the OK/Cancel panel evenly between the two buttons using integer division.
        cmdOkay.Width = pnlOkCancel.Width \ 2
        cmdCancel.Width = pnlOkCancel.Width \ 2
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Tag tells the caller that the dialog was dismissed without a choice.
        Me.Tag = "Canceled"
        Me.Hide()
    End Sub

    Private Sub mnuToolsUndo_Click(sender As Object, e As EventArgs) Handles mnuToolsUndo.Click
        mnuUndo.PerformClick()

    End Sub

    Private Sub frmEdit_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        ' PIDList saves its layout here because frmEdit_FormClosing skips that mode.
        If EditFileMode = "PIDList" Then
            SaveFormLocationSize(Me)
        End If

    End Sub

    Private Sub frmEdit_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        ' For the instance named dlgInput with caption Enter Pids:, PidsOnly rewrites the text
        ' when focus leaves.
        If Name = "dlgInput" And Text = "Enter Pids:" Then txtEdit.Text = PidsOnly(txtEdit.Text)

    End Sub

    Public Sub mnuReload_Click(sender As Object, e As EventArgs) Handles mnuReload.Click
        Dim sTemp As String = ""
        Dim sText As String = ""

        On Error GoTo L0

        If EditFileName = "" Then Exit Sub
        ' FTS reads EditFileName into sText and reports failure in sTemp; non-empty sTemp falls
        ' through to the message.
        FTS(EditFileName, sText, sTemp)
        txtEdit.Text = sText

        If sTemp = "" Then Exit Sub
L0:
        MsgBox(Err.Description & vbCrLf & sTemp)

    End Sub

    Private Sub mnuToolsReFormat_Click(sender As Object, e As EventArgs) Handles mnuToolsReFormat.Click
        Dim s As String = ""
        ' Only the frmOriginal instance reformats: it saves first, then calls
        ' frmMain.FormatUpdateGo.
        If Name = "frmOriginal" Then
            mnuSaveFile.PerformClick()
            frmMain.FormatUpdateGo(s)
        End If

    End Sub

    ''' <summary>
    ''' Applies the frmEdit_KeyPress character filter to the find box, so search text is upper-cased
    ''' in the same modes; instances named frmOriginal or frmUpdate upper-case every letter.
    ''' </summary>
    Private Sub txtFind_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFind.KeyPress
        Dim KeyAscii As Integer = Asc(e.KeyChar)

        Select Case KeyAscii
            Case 0, 8, 32 'backspace, tab and space
                '' do nothing
            Case 13, 42, 45, 46, 47, 48 To 57, 65 To 90 'return, *, -, ., /, numbers, capital letters
                '' do nothing
            Case 97 To 122 'small letters

                If (blnCapsOn = True) Or (EditFileMode = "PIDList") Or (EditFileMode = "Edit") Or (EditFileMode = "PID") Or (EditFileMode = "Linebyline") Then
                    If Not EditFileMode = "AllChar" Then
                        KeyAscii = KeyAscii - 32
                    End If
                End If

                If Name = "frmOriginal" Or Name = "frmUpdate" Then If KeyAscii > 96 Then KeyAscii = KeyAscii - 32

            Case Else
                If Not (EditFileMode = "AllChar") Then
                    Beep()
                    KeyAscii = 0
                End If
        End Select

        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then e.Handled = True

    End Sub

    ''' <summary>
    ''' Colours red column 19 of each line whose columns 2-9 read HISTORY= and whose column 19 holds
    ''' O; the line's first index plus 18 is that 0-based position. Each colouring moves the
    ''' selection, so the last coloured character stays selected.
    ''' </summary>
    Public Sub HighlightOther()
        Dim i As Integer

        For i = 0 To txtEdit.Lines.Length - 1
            If Mid(txtEdit.Lines(i), 2, 8) = "HISTORY=" Then
                If Mid(txtEdit.Lines(i), 19, 1) = "O" Then
                    txtEdit.Select(txtEdit.GetFirstCharIndexFromLine(i) + 18, 1)
                    txtEdit.SelectionColor = Drawing.Color.Red
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Each PID menu item takes the highlighted text, checks it with isValidPID, wraps it in a
    ''' one-element array and hands it to a helper that returns error text through its last
    ''' argument; that text or a runtime error ends in the same message box.
    ''' </summary>
    Private Sub mnuPlotByPid_Click(sender As Object, e As EventArgs) Handles mnuPlotByPid.Click
        Dim pids(0) As String
        Dim PidList As String = ""
        Dim sPid As String = ""

        On Error GoTo L1


        sPid = txtEdit.SelectedText

        If isValidPID(sPid) Then
            pids(0) = sPid
            PlotByPids(pids, PidList)

            If PidList <> "" Then GoTo L1
        Else
            MsgBox("Please highlight the PID first!")
        End If

        Exit Sub
L1:

        MsgBox(Err.Description & vbCrLf & PidList)

    End Sub

    Private Sub mnuDSbyPID_Click(sender As Object, e As EventArgs) Handles mnuDSbyPID.Click
        Dim pids(0) As String
        Dim PidList As String = ""

        Dim sPid As String = ""

        On Error GoTo L1

        sPid = txtEdit.SelectedText

        If isValidPID(sPid) Then
            pids(0) = sPid
            DownloadDatasheets(pids, PidList)
            If PidList <> "" Then GoTo L1
        Else
            MsgBox("Please highlight the PID first!")
        End If
        Exit Sub
L1:
        MsgBox(Err.Description & vbCrLf & PidList)

    End Sub
    Private Sub mnuNeighbor_Click(sender As Object, e As EventArgs) Handles mnuNeigbor.Click

        Dim arrPids(0) As String
        Dim Radius As Double = 0.0R
        ' ErrMsg carries the error text back from NeighborList.
        Dim ErrMsg As String = ""
        Dim strid As String = ""

        On Error GoTo L1

        strid = txtEdit.SelectedText

        If isValidPID(strid) Then
            arrPids(0) = strid
            ' Radius is passed as 0.0.
            NeighborList(arrPids, Radius, ErrMsg)
            If ErrMsg <> "" Then GoTo L1
        Else
            MsgBox("Please highlight the PID first!")
        End If
        Exit Sub
L1:
        MsgBox(Err.Description & vbCrLf & ErrMsg)

    End Sub

    ''' <summary>
    ''' Looks up the parent of the selected PID with GetParent, replaces arrPids(0) with it (i is
    ''' still 0), fetches that parent's historical text and shows the entries separated by blank
    ''' lines.
    ''' </summary>
    Private Sub mnuParentText_Click(sender As Object, e As EventArgs) Handles mnuParentText.Click
        Dim sMsg As String = ""
        Dim tmpParent As String = ""
        Dim sPid As String = ""
        Dim Title As String = ""
        ' This local sb hides the status bar field of the same name inside this method.
        Dim sb As String = ""
        Dim arrHistText() As String
        Dim arrPids() As String
        Dim i As Integer
        Dim retString As String = vbNewLine & vbNewLine

        ReDim arrHistText(0)
        ReDim arrPids(0)

        On Error GoTo L1

        sPid = txtEdit.SelectedText
        If isValidPID(sPid) Then

            arrPids(0) = sPid
            GetParent(arrPids(i), tmpParent, Title, gblTimeOut, sMsg)
            If tmpParent = "" Then
                sMsg = "Parent PID(s) not found!"
                GoTo L1
            End If
            arrPids(i) = tmpParent
            GetIntHistTextForAll(arrPids, arrHistText, gblTimeOut, sMsg, False)

            If sMsg <> "" Then GoTo L1

            sb = Join(arrHistText, retString)
            ViewFile(sb, False, 0, "Historical Text", "L", True, False, False)

        Else
            MsgBox("Please highlight the PID first!")

        End If
        Exit Sub
L1:
        MsgBox(Err.Description & vbCrLf & sMsg)

    End Sub

    ''' <summary>
    ''' Builds a one-row table under a fixed header from the pipe-separated record returned for the
    ''' PID; the record needs at least 19 fields, or the index error lands in the error block.
    ''' </summary>
    Private Sub mnuSynopticByPid_Click(sender As Object, e As EventArgs) Handles mnuSynopticByPid.Click

        Dim sItems() As String
        Dim sMsg As String = ""
        Dim sPid As String = ""
        Dim Title As String
        Dim C() As String
        Dim D0() As String
        Title = "PID     UID       DESIGNATION                     ST  CO                         CL  MT  S  M" & vbNewLine & vbNewLine

        ReDim D0(0)
        ReDim C(0)

        On Error GoTo L1

        sPid = txtEdit.SelectedText
        If isValidPID(sPid) Then
            C(0) = sPid
            GetIDBDataForAllJson(C, D0, gblTimeOut, sMsg, False)
            If sMsg <> "" Then GoTo L1

            sItems = Split(D0(0), "|")

            ' Row order follows the header: item 4, item 1, item 2 through Fmt3 at 30, item 7,
            ' item 8 at 25, items 18 and 15 at 2, then items 17 and 16.
            Title = Title & sItems(4) & "  " & sItems(1) & "  " & Fmt3(sItems(2), 30) & "  " & sItems(7) & "  " & Fmt3(sItems(8), 25) & "  " & Fmt3(sItems(18), 2) & "  " & Fmt3(sItems(15), 2) & "  " & sItems(17) & "  " & sItems(16) & vbNewLine

            ViewFile(Title, False, 0, "Synoptic Data", "P", False, False, False)

        Else
            MsgBox("Please highlight the PID first!")

        End If
        Exit Sub
L1:
        MsgBox(Err.Description & vbCrLf & sMsg)

    End Sub

    ''' <summary>
    ''' Shows the historical text of the selected PID as an abstract: a centred banner per PID, then
    ''' a header line and text for each report. S, X and Z condition codes also update Desc fields
    ''' or the local dates.
    ''' </summary>
    Private Sub DescByPid_Click(sender As Object, e As EventArgs) Handles DescByPid.Click
        Dim sMsg As String = ""
        Dim pad As Integer
        Dim bExOCF As Boolean
        Dim ViewText As String = ""
        Dim LastPrevParid As String = ""
        Dim sItems() As String
        Dim sData(0) As String
        Dim sData0(0) As String
        Dim D0(0) As String
        Dim ThisPid As String = ""
        Dim i As Integer
        Dim j As Integer
        Dim txt As String = ""
        Dim PrevPid As String = ""
        Dim OcfConDate As String

        On Error GoTo L4

        ThisPid = txtEdit.SelectedText
        If isValidPID(ThisPid) Then

            D0(0) = ThisPid
            GetIDBDataForAllJson(D0, sData0, gblTimeOut, sMsg, False)

            If sMsg <> "" Then GoTo L4

            For i = LBound(sData0) To UBound(sData0)
                sItems = Split(sData0(i), "|")
                ' Each record is reduced to item 4 and item 2 joined by a space; the banner lookup
                ' below expects the PID in the first six characters and the text from the eighth.
                sData0(i) = sItems(4) & " " & sItems(2)

            Next

            frmMain.sbStatusBar.Items(0).Text = "Retrieving descriptions for PID"

            GetIntHistTextForAll(D0, sData, 30, sMsg, False)
            For i = LBound(sData) To UBound(sData)
                'sItems, desig|date|cond|agcy|cop|par|his|
                sItems = Split(sData(i), "|")
                ThisPid = sItems(0)
                ' A banner is written only when the PID differs from the previous record's.
                If ThisPid <> PrevPid Then

                    For j = LBound(sData0) To UBound(sData0)
                        If Microsoft.VisualBasic.Left(sData0(j), 6) = ThisPid Then
                            txt = Mid(sData0(j), 8)
                            ' Centres the text on a 74-character line: a 20-character txt gives 37
                            ' - 10 = 27 equal signs on each side.
                            pad = (74 \ 2) - (Len(txt) \ 2)
                            Exit For
                        End If
                    Next

                    ViewText = ViewText & StrDup(pad, "=") & " " & ThisPid & " " & txt & " " & StrDup(pad, "=") & vbCrLf

                    PrevPid = ThisPid

                End If
                If sItems(2) = "S" Then
                    ' S reports supply the monitor date, COP and agency symbol stored in Desc.
                    Desc.MonDate = sItems(1)
                    Desc.MonCOP = sItems(4)
                    Desc.MonAgcySymbol = sItems(3)


                ElseIf sItems(2) = "X" Then
                    OcfConDate = sItems(1)

                ElseIf sItems(2) = "Z" Then
                    bExOCF = True
                    OcfConDate = sItems(1)

                End If

                'generates the header in the abstract
                ViewText = ViewText & "------ Report Date: " & sItems(1) & "  Cond: " & sItems(2)

                ViewText = ViewText & "  Agency: " & sItems(3) & "  COP: " & sItems(4) & " ------" & vbCrLf & vbCrLf

                ' Report text, when present, follows its header with two blank lines after it.
                If sItems(5) <> "" Then ViewText = ViewText & sItems(5) & vbCrLf & vbCrLf & vbCrLf

            Next

            ' The viewer title is the PID of the last record processed.
            ViewFile(ViewText, False, 0, ThisPid, "P", True, False, False)

        Else
            MsgBox("Please highlight the PID first!")

        End If
        Exit Sub
L4:

        MsgBox(Err.Description & vbCrLf & sMsg)

    End Sub

End Class
