' Saves and restores each form's position and size in the per-user application settings, under a
' section named after the form and keys suffixed by the monitor count in gblMonitors.
' LoadFormLocationSize reads the keys SaveFormLocationSize writes, then pulls the form back onto a
' screen from Screen.AllScreens. GetActiveMonitor reads the same Left key to decide which monitor
' a form sits on. The other helpers count, close, move or list the forms in
' My.Application.OpenForms, or clear controls on a form's top level and one level into GroupBox
' and Panel containers.
Imports System.Reflection
Module modFormUtil
    'Returns the monitor a form was placed on. This allows an app
    'user to specify a startup monitor for the app. This code supports
    'up to four monitors.
    Public Function GetActiveMonitor(ByVal oForm As System.Windows.Forms.Form) As Integer

        ' A form with no Name has no settings section to read, so it is reported as monitor 1.
        If oForm.Name = "" Then Return 1
        ' Minimized forms count as monitor 1 and are not moved. Otherwise each branch overwrites
        ' oForm.Left with the stored Left value for that monitor count, or 0 when none is stored,
        ' so calling this function also repositions the form.
        If oForm.WindowState <> FormWindowState.Minimized Then
            ' Working-area widths are summed in Screen.AllScreens order, so the checks treat the
            ' screens as side by side in that order. The largest threshold is tested first and the
            ' first match wins. With widths of 1920 each, a stored Left of 4000 is not past 5760
            ' but is past 3840, so 3 is returned.
            If gblMonitors = 4 Then
                'First restore the previous location.
                oForm.Left = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Left4", "0"))
                'This returns the current monitor.
                If oForm.Left > _
                    Screen.AllScreens(0).WorkingArea.Width + _
                     Screen.AllScreens(1).WorkingArea.Width + _
                     Screen.AllScreens(2).WorkingArea.Width _
                         Then Return 4
                If oForm.Left > _
                    Screen.AllScreens(0).WorkingArea.Width + _
                    Screen.AllScreens(1).WorkingArea.Width _
                        Then Return 3
                ' The comparisons are strict, so a Left exactly equal to the first width, such as
                ' 1920, still gives monitor 1.
                If oForm.Left > Screen.AllScreens(0).WorkingArea.Width _
                    Then Return 2
                Return 1
            ElseIf gblMonitors = 3 Then
                'First restore the previous location.
                oForm.Left = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Left3", "0"))
                'This returns the current monitor.
                If oForm.Left > _
                    Screen.AllScreens(0).WorkingArea.Width + _
                    Screen.AllScreens(1).WorkingArea.Width _
                    Then Return 3
                If oForm.Left > Screen.AllScreens(0).WorkingArea.Width _
                    Then Return 2
                Return 1
            ElseIf gblMonitors = 2 Then
                'First restore the previous location.
                oForm.Left = CInt(GetSetting(My.Application.Info.Title, oForm.Name, "Left2", "0"))
                'This returns the current monitor.
                If oForm.Left > Screen.PrimaryScreen.WorkingArea.Width Then Return 2 Else Return 1
            Else
                ' Any other count, such as 1 or more than 4, gives 1 without reading a setting or
                ' moving the form.
                Return 1
            End If
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' The stored position is applied first and then corrected against the real screen bounds. A
    ''' form that was never saved starts at 0,0, and a sizable form starts at 640 by 480.
    ''' </summary>
    Public Sub LoadFormLocationSize(ByRef oForm As System.Windows.Forms.Form)
        Dim intCurrentScreen As Integer
        Dim intFormBottom As Integer
        Dim intPrimaryScreen As Integer
        Dim intCount As Integer
        Dim arrScreenBoundsLeft() As Integer
        Dim arrScreenBoundsTop() As Integer
        Dim arrScreenBoundsWidth() As Integer
        Dim arrScreenBoundsHeight() As Integer
        Dim strTop As String = ""
        Dim strLeft As String = ""
        Dim strHeight As String = ""
        Dim strWidth As String = ""

        ' Any failing statement, such as CInt on a stored value it cannot convert, is skipped, and
        ' the property keeps its previous value.
        On Error Resume Next

        ' Every form except frmMain takes frmMain's icon.
        If oForm.Name <> "frmMain" Then oForm.Icon = frmMain.Icon Else If oForm.Name = "" Then Exit Sub

        ' An empty caption becomes the title and version. With Major 2, Minor 5 and gblRevision 7
        ' it reads "Title 2.05.7", because Minor is padded to two digits.
        If oForm.Text = "" Then _
            oForm.Text = My.Application.Info.Title & " " & My.Application.Info.Version.Major.ToString("#0") & _
            "." & My.Application.Info.Version.Minor.ToString("00") & "." & gblRevision

        If oForm.WindowState <> FormWindowState.Minimized Then
            ' Setting keys carry the monitor count for two to four monitors, and no suffix
            ' otherwise, so each monitor setup keeps its own layout.
            ' With gblMonitors = 2 the keys are Top2, Left2, Width2 and Height2, the same keys
            ' SaveFormLocationSize writes.
            strTop = "Top" & If(gblMonitors >= 2 And gblMonitors <= 4, gblMonitors.ToString, "")
            strLeft = "Left" & If(gblMonitors >= 2 And gblMonitors <= 4, gblMonitors.ToString, "")
            strWidth = "Width" & If(gblMonitors >= 2 And gblMonitors <= 4, gblMonitors.ToString, "")
            strHeight = "Height" & If(gblMonitors >= 2 And gblMonitors <= 4, gblMonitors.ToString, "")

            ' Top and Left default to "0", so a form with no saved position is placed at the
            ' origin.
            oForm.Top = CInt(GetSetting(My.Application.Info.Title, oForm.Name, strTop, "0"))
            oForm.Left = CInt(GetSetting(My.Application.Info.Title, oForm.Name, strLeft, "0"))

            'This traps when a form relocates to the upper left corner when it is closed.
            If Math.Abs(oForm.Top) < 5 Then oForm.Top = 0
            ' A Left of -3 or 4 is snapped to 0 in the same way as Top.
            If Math.Abs(oForm.Left) < 5 Then oForm.Left = 0 'Work around for above
            ' Size is only restored for forms with a maximize box and a sizable border. Other
            ' forms keep their designer size.
            If oForm.MaximizeBox And oForm.FormBorderStyle = FormBorderStyle.Sizable Then
                 oForm.Width = CInt(GetSetting(My.Application.Info.Title, oForm.Name, strWidth, "640"))
                 oForm.Height = CInt(GetSetting(My.Application.Info.Title, oForm.Name, strHeight, "480"))
            End If
        End If

        ' arrScreenBoundsLeft holds each screen's left edge. All four arrays are indexed like
        ' Screen.AllScreens.
        ReDim arrScreenBoundsLeft(Screen.AllScreens.Length - 1)
        ReDim arrScreenBoundsTop(Screen.AllScreens.Length - 1)
        ReDim arrScreenBoundsWidth(Screen.AllScreens.Length - 1)
        ReDim arrScreenBoundsHeight(Screen.AllScreens.Length - 1)

        'This gets the bounds of the screens and which is the primary screen.
        For intCount = 0 To Screen.AllScreens.Length - 1
            arrScreenBoundsLeft(intCount) = Screen.AllScreens(intCount).Bounds.Left
            arrScreenBoundsTop(intCount) = Screen.AllScreens(intCount).Bounds.Top
            arrScreenBoundsWidth(intCount) = Screen.AllScreens(intCount).Bounds.Width
            arrScreenBoundsHeight(intCount) = Screen.AllScreens(intCount).Bounds.Height
            If Screen.AllScreens(intCount).Primary Then intPrimaryScreen = intCount
        Next intCount

        ' A value of -1 marks that no screen has matched yet.
        intCurrentScreen = -1

        'This checks if the form is in the active screen(s). If not the primary
        'screen is made active.
        For intCount = 0 To Screen.AllScreens.Length - 1
            ' The first screen in AllScreens order whose right edge lies more than 5 pixels past
            ' the form's left edge is chosen. With screens at 0 and 1920, each 1920 wide, a Left
            ' of 2000 fails the first test (2005 < 1920 is false) but passes the second, which
            ' selects index 1.
            If oForm.Left + 5 < arrScreenBoundsLeft(intCount) + arrScreenBoundsWidth(intCount) Then
                intCurrentScreen = intCount
                Exit For
            End If
        Next intCount

        ' A form whose left edge is past every screen's right edge falls back to the first
        ' AllScreens entry and is moved to 0,0.
        If intCurrentScreen = -1 Then
            intCurrentScreen = 0
            oForm.Left = 0
            oForm.Top = 0
        End If

        'This makes sure the form's top is on the current screen.
        If oForm.Top < arrScreenBoundsTop(intCurrentScreen) Then _
            oForm.Top = arrScreenBoundsTop(intCurrentScreen)
        ' Width and height are capped to the chosen screen's full bounds. Only Top is moved, so
        ' the left edge is not checked against the screen's left edge.
        If oForm.Width > arrScreenBoundsWidth(intCurrentScreen) Then _
            oForm.Width = arrScreenBoundsWidth(intCurrentScreen)
        If oForm.Height > arrScreenBoundsHeight(intCurrentScreen) Then _
            oForm.Height = arrScreenBoundsHeight(intCurrentScreen)

        ' This holds the form's bottom edge, which is compared with the screen's bottom edge. With a
        ' screen at Top 0 with Height 1080, a form at Top 700 with Height 500 has its bottom at 1200, so it
        ' is moved up to the screen's top.
        intFormBottom = oForm.Top + oForm.Height
        'This checks if form is on the current screen. If not the form
        'is moved to the monitor's top.
        If intFormBottom > arrScreenBoundsTop(intCurrentScreen) + arrScreenBoundsHeight(intCurrentScreen) Then _
            oForm.Top = arrScreenBoundsTop(intCurrentScreen)
    End Sub

    ''' <summary>
    ''' Writes the current bounds under the form's name. It uses the same key suffixes that
    ''' LoadFormLocationSize reads for the same gblMonitors value.
    ''' </summary>
    Public Sub SaveFormLocationSize(ByRef oForm As System.Windows.Forms.Form)

        On Error Resume Next

        ' A form without a Name has no section, so nothing is written.
        If oForm.Name = "" Then Exit Sub

        ' Minimized forms are not saved, so the last normal position stays stored.
        If oForm.WindowState <> FormWindowState.Minimized Then
            If gblMonitors = 4 Then
                SaveSetting(My.Application.Info.Title, oForm.Name, "Top4", oForm.Top.ToString)
                ' A negative Left is not written, so the earlier stored value remains. In the 2 to
                ' 4 monitor branches Top is written even when negative.
                If oForm.Left >= 0 Then _
                    SaveSetting(My.Application.Info.Title, oForm.Name, "Left4", oForm.Left.ToString)
                ' Size is written whenever there is a maximize box, but it is read back only when
                ' the border is also sizable. A zero height or width is not written.
                If oForm.MaximizeBox Then
                    If oForm.Height > 0 Then SaveSetting(My.Application.Info.Title, oForm.Name, "Height4", oForm.Height.ToString)
                    If oForm.Width > 0 Then SaveSetting(My.Application.Info.Title, oForm.Name, "Width4", oForm.Width.ToString)
                End If
            ElseIf gblMonitors = 3 Then
                SaveSetting(My.Application.Info.Title, oForm.Name, "Top3", oForm.Top.ToString)
                If oForm.Left >= 0 Then _
                    SaveSetting(My.Application.Info.Title, oForm.Name, "Left3", oForm.Left.ToString)
                If oForm.MaximizeBox Then
                    If oForm.Height > 0 Then SaveSetting(My.Application.Info.Title, oForm.Name, "Height3", oForm.Height.ToString)
                    If oForm.Width > 0 Then SaveSetting(My.Application.Info.Title, oForm.Name, "Width3", oForm.Width.ToString)
                End If
            ElseIf gblMonitors = 2 Then
                SaveSetting(My.Application.Info.Title, oForm.Name, "Top2", oForm.Top.ToString)
                If oForm.Left >= 0 Then _
                    SaveSetting(My.Application.Info.Title, oForm.Name, "Left2", oForm.Left.ToString)
                If oForm.MaximizeBox Then
                    If oForm.Height > 0 Then SaveSetting(My.Application.Info.Title, oForm.Name, "Height2", oForm.Height.ToString)
                    If oForm.Width > 0 Then SaveSetting(My.Application.Info.Title, oForm.Name, "Width2", oForm.Width.ToString)
                End If
            Else
                ' Counts other than 2, 3 or 4 use unsuffixed keys, which match what
                ' LoadFormLocationSize reads for those counts. Here Top is written only when it is
                ' not negative.
                If oForm.Top >= 0 Then _
                    SaveSetting(My.Application.Info.Title, oForm.Name, "Top", oForm.Top.ToString)
                If oForm.Left >= 0 Then _
                    SaveSetting(My.Application.Info.Title,
                        oForm.Name, "Left", oForm.Left.ToString)
                If oForm.MaximizeBox Then
                    If oForm.Height > 0 Then SaveSetting(My.Application.Info.Title, oForm.Name, "Height", oForm.Height.ToString)
                    If oForm.Width > 0 Then SaveSetting(My.Application.Info.Title, oForm.Name, "Width", oForm.Width.ToString)
                End If
            End If
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Empties TextBox, ComboBox and ListBox text on the form and inside top-level GroupBox and
    ''' Panel controls. RichTextBox is only handled at the top level. blnChangeBackColor also resets
    ''' both colors from fixed OLE values. blnDisplayHidden makes the containers, the cleared
    ''' controls and top-level buttons and labels visible.
    ''' </summary>
    Public Sub ClearAform(ByRef frm As Form, _
        ByVal blnChangeBackColor As Boolean, Optional ByVal blnDisplayHidden As Boolean = True)

        Dim myControlIn As Control
        Dim myControlIn2 As Control

        For Each myControlIn In frm.Controls
            ' Containers are walked one level deep only, so a panel inside a group box keeps its
            ' controls unchanged.
            If TypeOf myControlIn Is GroupBox Or TypeOf myControlIn Is Panel Then
                If blnDisplayHidden = True Then myControlIn.Visible = True
                For Each myControlIn2 In myControlIn.Controls
                    If TypeOf myControlIn2 Is TextBox Or _
                        TypeOf myControlIn2 Is ComboBox Or TypeOf myControlIn2 Is ListBox Then
                        myControlIn2.Text = ""
                        If blnChangeBackColor = True Then _
                            myControlIn2.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                        If blnChangeBackColor = True Then _
                            myControlIn2.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                        If blnDisplayHidden = True Then myControlIn2.Visible = True
                    End If
                Next myControlIn2
            ElseIf TypeOf myControlIn Is TextBox Or _
                TypeOf myControlIn Is ComboBox Or TypeOf myControlIn Is ListBox Or _
                TypeOf myControlIn Is RichTextBox Then
                myControlIn.Text = ""
                If blnChangeBackColor = True Then _
                    myControlIn.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                If blnChangeBackColor = True Then _
                    myControlIn.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                If blnDisplayHidden = True Then myControlIn.Visible = True
            ElseIf TypeOf myControlIn Is Button Or TypeOf myControlIn Is Label Then
                If blnDisplayHidden = True Then myControlIn.Visible = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' The first open form with the name decides the result. When no form matches, it returns
    ''' False, so a hidden form and a form that is not open give the same answer.
    ''' </summary>
    Public Function IsFormVisible(ByVal strFormName As String) As Boolean
        Dim myform As Form

        IsFormVisible = False

        For Each myform In My.Application.OpenForms()
            If myform.Name = strFormName Then
                IsFormVisible = myform.Visible
                Exit For
            End If
        Next myform
    End Function

    Public Sub CloseForm(ByVal strFormName As String, ByVal strTag As String)
        Dim myform As Form
        'Used to close a second Image Form. This was necessary
        'because the main Image form from the DB was set to
        'maximized only which is done when a second form is
        'opened.
        For Each myform In My.Application.OpenForms()
            ' Only the first matching form is closed. Leaving the loop right after Close avoids
            ' enumerating OpenForms after the close has changed it.
            If myform.Name = strFormName And myform.Tag Is strTag Then
                myform.Close()
                Exit For
            End If
        Next myform
    End Sub

    ''' <summary>
    ''' The count is added to the value passed in rather than replacing it. Passing 2 with three
    ''' frmImage forms open leaves 5, so callers should pass 0.
    ''' </summary>
    Public Sub GetNumImageForms(ByRef intNumImageForms As Integer)
        Dim myform As System.Windows.Forms.Form

        For Each myform In My.Application.OpenForms()
            If myform.Name = "frmImage" Then _
                intNumImageForms = intNumImageForms + 1
        Next myform
    End Sub

    ''' <summary>
    ''' Each element is one pipe-delimited record, for example "frmMain|0|0|800|600|True".
    ''' </summary>
    Public Sub GetFormLocation(ByRef arrFormSizes() As String)
        Dim intCount As Integer
        Dim myform As System.Windows.Forms.Form

        'This lists the name, location, size and visibility of each open form.
        ReDim arrFormSizes(0)
        For Each myform In My.Application.OpenForms()
            ReDim Preserve arrFormSizes(intCount)
            arrFormSizes(intCount) = myform.Name & "|" & myform.Left.ToString & "|" & _
                myform.Top.ToString & "|" & myform.Width.ToString & "|" & myform.Height.ToString & "|" & _
                myform.Visible.ToString
            intCount = intCount + 1
        Next myform
    End Sub

    Public Sub CloseAllForms()
        Dim myform As System.Windows.Forms.Form
        On Error Resume Next
        'This closes all forms but the MDI form(frmMain).
        For Each myform In My.Application.OpenForms.Cast(Of Form)().ToList()
            If Not myform.Name = "frmMain" Then
                myform.Close()
            End If
        Next myform
    End Sub

    Public Sub MoveOpenForms()
        Dim myform As System.Windows.Forms.Form
        Dim pnt As Drawing.Point

        pnt.X = 0
        pnt.Y = 0

        ' Every open form, frmMain included, is moved to 0,0. For an MDI child this point is
        ' relative to its parent's client area.
        For Each myform In My.Application.OpenForms
            myform.Location = pnt
        Next myform
    End Sub

    ''' <summary>
    ''' Counts the open forms with this name. The result starts at 0, so it stays 0 when none match.
    ''' </summary>
    Public Function FormNumber(ByVal strFormName As String) As Integer
        Dim myform As System.Windows.Forms.Form

        For Each myform In My.Application.OpenForms()
            If myform.Name = strFormName Then
                FormNumber = FormNumber + 1
            End If
        Next myform
    End Function

    ''' <summary>
    ''' Returns True if any open form has the name, and otherwise keeps the default False. The loop
    ''' does not stop at the first match.
    ''' </summary>
    Public Function IsFormLoaded(ByVal strFormName As String) As Boolean
        Dim myform As System.Windows.Forms.Form

        For Each myform In My.Application.OpenForms()
            If myform.Name = strFormName Then
                IsFormLoaded = True
            End If
        Next myform
    End Function

    ''' <summary>
    ''' Each name is followed by CR LF, including the last one. The output matches GetFormsLoaded.
    ''' </summary>
    Public Function ListFormsLoaded() As String
        Dim myform As System.Windows.Forms.Form

        ListFormsLoaded = ""
        For Each myform In My.Application.OpenForms()
            ListFormsLoaded = ListFormsLoaded & myform.Name & vbCrLf
        Next myform
    End Function

    ''' <summary>
    ''' Closes only the first matching form and returns True straight away. True means Close was
    ''' called, and a FormClosing handler can still cancel the close.
    ''' </summary>
    Public Function UnloadForm(ByVal strFormName As String) As Boolean
        Dim myform As Form

        'Close the form if it is currently open
        For Each myform In My.Application.OpenForms()
            If myform.Name = strFormName Then
                myform.Close()
                Return True
            End If
        Next myform
        Return False
    End Function

    ''' <summary>
    ''' Items.Clear empties each combo box's list. Combo boxes nested more than one container deep
    ''' are not reached.
    ''' </summary>
    Public Sub ClearDropDowns(ByRef frm As Form)
        Dim myControlIn As Control
        Dim myControlIn2 As Control

        For Each myControlIn In frm.Controls
            If TypeOf myControlIn Is ComboBox Then
                CType(myControlIn, ComboBox).Items.Clear()
            ElseIf TypeOf myControlIn Is GroupBox Or TypeOf myControlIn Is Panel Then
                For Each myControlIn2 In myControlIn.Controls
                    If TypeOf myControlIn2 Is ComboBox Then
                        CType(myControlIn2, ComboBox).Items.Clear()
                    End If
                Next myControlIn2
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unchecks check boxes at the top level and one level inside GroupBox and Panel controls.
    ''' </summary>
    Public Sub ClearCheckBoxes(ByRef frm As Form)
        Dim myControlIn As Control
        Dim myControlIn2 As Control

        For Each myControlIn In frm.Controls
            If TypeOf myControlIn Is GroupBox Or TypeOf myControlIn Is Panel Then
                For Each myControlIn2 In myControlIn.Controls
                    If TypeOf myControlIn2 Is CheckBox Then
                        CType(myControlIn2, CheckBox).Checked = False
                    End If
                Next myControlIn2
            ElseIf TypeOf myControlIn Is CheckBox Then
                CType(myControlIn, CheckBox).Checked = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Works like ClearAform but only on TextBox controls. It always resets colors and always makes
    ''' the containers and text boxes visible.
    ''' </summary>
    Public Sub ClearTextBoxes(ByRef frm As Form)
        Dim myControlIn As Control
        Dim myControlIn2 As Control

        For Each myControlIn In frm.Controls
            If TypeOf myControlIn Is GroupBox Or TypeOf myControlIn Is Panel Then
                myControlIn.Visible = True
                For Each myControlIn2 In myControlIn.Controls
                    If TypeOf myControlIn2 Is TextBox Then
                        myControlIn2.Text = ""
                        myControlIn2.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                        myControlIn2.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                        myControlIn2.Visible = True
                    End If
                Next myControlIn2
            ElseIf TypeOf myControlIn Is TextBox Then
                myControlIn.Text = ""
                myControlIn.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                myControlIn.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                myControlIn.Visible = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only types whose direct base is Form are added, so a form that derives from another form
    ''' class is skipped. Types are appended to frmList without clearing it first.
    ''' </summary>
    Public Sub GetFormCollection(ByRef frmList As List(Of Type))
        'This routine gets all the collection of form names.

        Dim asm As Assembly() = AppDomain.CurrentDomain.GetAssemblies()
        For Each asTmp As Assembly In asm
            Dim types As Type() = asTmp.GetTypes()
            For Each tp As Type In types
                If tp.BaseType Is GetType(Form) Then
                    frmList.Add(tp)
                End If
            Next
        Next
    End Sub

    Public Function GetFormsLoaded() As String
        'Lists all the form names currently loaded in memory.
        Dim frm As Form
        Dim strFormsLoaded As String = ""

        For Each frm In My.Application.OpenForms
            strFormsLoaded &= frm.Name & vbCrLf
        Next frm
        Return strFormsLoaded
    End Function

    ''' <summary>
    ''' Same format as GetFormsLoaded, but only forms whose Visible is True are listed.
    ''' </summary>
    Public Function GetFormsVisible() As String
        'Lists all visible forms
        Dim frm As Form
        Dim strVisibleForms As String = ""

        For Each frm In My.Application.OpenForms
            If frm.Visible Then
                strVisibleForms &= frm.Name & vbCrLf
            End If
        Next frm
        Return strVisibleForms
    End Function

    ''' <summary>
    ''' Only TB's selected text is copied. An empty selection leaves the clipboard untouched.
    ''' </summary>
    Public Sub txtCutCopyPaste(ByVal TB As TextBox, ByVal e As KeyEventArgs, ByVal strOrigText As String)
        Dim x As Integer
        Dim Ok As Boolean = True
        Dim Erase_Add As Boolean = True

        ' Copy selected text to the clipboard.
        If TB.SelectedText <> "" Then
            My.Computer.Clipboard.Clear()
            My.Computer.Clipboard.SetText(TB.SelectedText)
        End If
        Dim CntrlIns As Boolean
        Dim ShftIns As Boolean
        Dim CtrlD As Boolean
    End Sub
    Public Sub ScrollToLine(ByVal oForm As Form, ByVal RTB As RichTextBox, ByVal e As KeyEventArgs)
        ' SelectionStart is a character offset, so gblCurrentLine moves the caret to that
        ' character position in RTB.
        RTB.SelectionStart = gblCurrentLine
    End Sub
End Module
