''' <summary>
''' Displays numbered survey points from a fixed-column coordinate file as symbols on a map drawn
''' straight onto the form, with panning and zooming, and lets the user pick points with the mouse
''' for distances, loop closures and point actions. The view is held in m_URect (its top-left is the
''' west edge easting and north edge northing), m_Res (map units per pixel) and m_ZF (zoom step),
''' and ScrXYToUTM and UTMToScrXY convert between pixels and map coordinates from them. Menu, wheel
''' and mouse handlers change those fields and call Refresh, which runs OnPaint; setting
''' m_blnInitial first makes OnPaint reload the point file and fit the whole project again. Mouse
''' handlers carry state between events in Dragging, Inversing and arrLoopPt, and FindClosestPt
''' snaps a click to the nearest point through SnapPt.
''' </summary>
Friend Class frmPlotTrans
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Point numbers picked for a loop closure by Shift+left clicks, filled from index 1; index 0
    ''' holds no pick, and a pick that repeats index 1 closes the loop and triggers ComputeLoop.
    ''' </summary>
    Private arrLoopPt() As Integer
    Private ReadOnly arrSnapPt() As Integer
    Private ReadOnly booFound As Boolean
    ''' <summary>
    ''' True for points flagged as landmarks in the coordinate file; these are drawn as circles and
    ''' get no triangle. Indexed by point number like North, East, H and V.
    ''' </summary>
    Private blnLndMk(HighSSN) As Boolean
    Private blnLoopCheck As Boolean
    Private ReadOnly CityN() As Double
    Private ReadOnly CityE() As Double
    Private ReadOnly CityName() As String
    ''' <summary>
    ''' Set by a left press outside Shift and inverse handling and cleared on release; while set,
    ''' MouseMove draws the rubber band from (DragX1, DragY1) to (DragX2, DragY2) in pixels.
    ''' </summary>
    Private Dragging As Boolean
    Private DragX1 As Single
    Private DragX2 As Single
    Private DragY1 As Single
    Private DragY2 As Single
    ''' <summary>
    ''' Eastings (and northings, below) indexed directly by point number; LoadPlotFile grows them up
    ''' to HighPt, and a zero northing marks a number with no point.
    ''' </summary>
    Private East(HighSSN) As Double
    ''' <summary>
    ''' Single-character horizontal code per point, from column 55 of the file; OnPaint picks the
    ''' triangle colour from it.
    ''' </summary>
    Private H(HighSSN) As String
    ''' <summary>
    ''' HighPt and LowPt bound every loop over point numbers; LoadPlotFile starts LowPt at 10000 and
    ''' HighPt at 0 so the first record sets both.
    ''' </summary>
    Private HighPt As Short
    ''' <summary>
    ''' Inverse mode, set from the menu or context menu with InvFromPt as the start; the next left
    ''' click snaps to InvToPt, reports the distance and clears all four Inv fields.
    ''' </summary>
    Private Inversing As Boolean
    Private InvFromPt As Short
    Private InvToX As Single
    Private InvToY As Single
    Private InvToPt As Short
    Private ReadOnly LastPt As Short
    ''' <summary>
    ''' Highest used index of arrLoopPt; reset to 0 together with the array after a loop is
    ''' computed, fails, or is cancelled by a right click.
    ''' </summary>
    Private LoopIndex As Integer
    Private LowPt As Short
    ''' <summary>
    ''' When True, the next OnPaint reloads the point file and refits the whole project to the
    ''' window, discarding the current zoom; Resize, the Plot menu and printing set it.
    ''' </summary>
    Private m_blnInitial As Boolean
    ''' <summary>
    ''' Map units per screen pixel. Each zoom step halves or doubles it, so one zoom factor step
    ''' changes the scale by two.
    ''' </summary>
    Private m_Res As Double
    ''' <summary>
    ''' Visible map area: X is the west edge easting, Y the north edge northing, Width and Height
    ''' the spans. Because Y is the top, northing falls as screen Y grows.
    ''' </summary>
    Private m_URect As RectangleF
    ''' <summary>
    ''' Zoom factor of the fitted whole-project view; zooming out by menu or wheel never goes below
    ''' it.
    ''' </summary>
    Private m_MaxZoom As Short
    Private ReadOnly ModF As Short
    Private North(HighSSN) As Double
    ''' <summary>
    ''' Height-to-width ratio of the primary screen, set on load; OnPaint declares a Static of the
    ''' same name, which hides this field there.
    ''' </summary>
    Private ScrnRatio As Double
    Private ReadOnly SelectedFont As String = ""
    ''' <summary>
    ''' Point most recently snapped by FindClosestPt; the context menu and inverse act on it, and 0
    ''' means none.
    ''' </summary>
    Private SnapPt As Short
    ''' <summary>
    ''' Single-character vertical code per point, from column 57, which chooses the square's colour
    ''' in OnPaint.
    ''' </summary>
    Private V(HighSSN) As String
    ''' <summary>
    ''' Zoom factor from 1 (widest) to 14; menu and wheel zoom-in stop at 14, and Find always sets
    ''' 10.
    ''' </summary>
    Private m_ZF As Short
    Private ReadOnly m_Zoom As Boolean
    ''' <summary>
    ''' Map centre (easting, then northing below) around which zoom in, zoom out and Find scale the
    ''' view.
    ''' </summary>
    Private m_ZoomX As Double
    Private m_ZoomY As Double
    Private Sub frmPlotTrans_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Stores the window position and size so LoadFormLocationSize can restore them the next
        ' time the form opens.
        SaveFormLocationSize(Me)
    End Sub

    Private Sub frmPlotTrans_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F1 Then
            Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Melvolio.chm", HelpNavigator.Topic, "Plotting.htm")
        End If
    End Sub

    Private Sub frmPlotTrans_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ' The settings are stored as the text True or False and converted to Boolean on
        ' assignment; missing keys default to True, so labels, ticks and the title all show on a
        ' first run.
        mnuPltNum.Checked = GetSetting(My.Application.Info.Title, Me.Name, "PlotNum", "True")
        mnuPltPID.Checked = GetSetting(My.Application.Info.Title, Me.Name, "PlotPid", "True")
        mnuPltDes.Checked = GetSetting(My.Application.Info.Title, Me.Name, "PlotDes", "True")
        mnuPlotGridTks.Checked = GetSetting(My.Application.Info.Title, Me.Name, "PlotGrid", "True")
        mnuPltTitle.Checked = GetSetting(My.Application.Info.Title, Me.Name, "PlotTitle", "True")
        ScrnRatio = Screen.PrimaryScreen.Bounds.Height / Screen.PrimaryScreen.Bounds.Width
        mnuEdit.Visible = True
        mnuGPPC.Visible = True
        LoadFormLocationSize(Me)
    End Sub

    Private Sub frmPlotTrans_MouseDown(ByVal sender As Object,
                                       ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Dim ButtonDown As Short = e.Button \ &H100000 ' \ = integer division; right=2, left =1
        Dim ErrString As String = ""
        Dim i As Integer
        ' Keys.Shift is &H10000, Control &H20000 and Alt &H40000, so this is 1 only for Shift
        ' alone; Shift+Control gives 3 and takes the ordinary click path.
        Dim ShiftChk As Short = ModifierKeys \ &H10000
        Dim st As String = ""
        Dim X As Integer = e.X
        Dim Y As Integer = e.Y
        On Error GoTo ErrorHandler
        If ButtonDown = 1 Then
            If ShiftChk = 1 Then
                Dim arrx, arry As Single
                arrx = X
                arry = Y
                ' FindClosestPt sets SnapPt only when a point lies within 500 map units of the
                ' click. Otherwise SnapPt stays 0.
                SnapPt = 0
                Call FindClosestPt(arrx, arry, SnapPt)
                Y = arry
                X = arrx
                ' When arrSnapPt holds candidate numbers, they are listed four digits each and the
                ' typed choice replaces the snapped point; Val of an empty or non-numeric answer
                ' gives 0, which ends in the not found message.
                If arrSnapPt Is Nothing = False Then
                    For i = LBound(arrSnapPt) To UBound(arrSnapPt)
                        st &= vbCrLf & Fmt(arrSnapPt(i), "0000")
                    Next
                    SnapPt = Val(InputBox("Which point?" & vbCrLf & st))
                End If
                If SnapPt = 0 Then
                    MsgBox("Point not found!")
                    Exit Sub
                End If
                ' The first pick lands at index 1, and arrLoopPt(1) is checked before the new pick
                ' is stored so that repeating the first point closes the loop: picks 12, 15, 20,
                ' 12 fill indexes 1 to 4 and run ComputeLoop on the fourth. On the very first pick
                ' arrLoopPt(1) is still 0, so it is simply stored.
                LoopIndex += 1
                ReDim Preserve arrLoopPt(LoopIndex)
                If SnapPt = arrLoopPt(1) Then
                    arrLoopPt(LoopIndex) = SnapPt
                    Call ComputeLoop(ErrString)
                    If ErrString <> "" Then MsgBox(ErrString, vbCritical, "Compute Loop")
                Else
                    arrLoopPt(LoopIndex) = SnapPt
                    ' The marker is centred on the point's own position, not the click: the
                    ' 10-pixel square starting at Y+19 has its centre at Y+24, matching the
                    ' 24-pixel header offset OnPaint adds to every point.
                    Dim m_UTMNorth As Double = North(SnapPt)
                    Dim m_UTMEast As Double = East(SnapPt)
                    Call UTMToScrXY(m_UTMNorth, m_UTMEast, X, Y)
                    Dim m_Brush As SolidBrush = New SolidBrush(Color.Red)
                    Dim m_Pen2 As Pen = New Pen(Color.Red, 1)
                    Dim m_Brush2 As SolidBrush = New SolidBrush(Color.Red)
                    Dim ScrGraphics As Graphics = CreateGraphics
                    Dim arcRect As Rectangle = New Rectangle(X - 5, Y + 19, 10, 10)
                    ScrGraphics.FillEllipse(m_Brush2, arcRect)
                    m_Brush.Dispose()
                    m_Pen2.Dispose()
                    m_Brush2.Dispose()
                    ScrGraphics.Dispose()
                End If
                Exit Sub
            End If
            ' Both drag corners start at the press point, so a release without horizontal movement
            ' is treated as a recentre click in MouseUp.
            DragX1 = X
            DragY1 = Y
            DragX2 = X
            DragY2 = Y
            If Inversing Then
                Dim arrx, arry As Single
                arrx = X
                arry = Y
                ' The end point is the nearest point within 500 map units; if none is that close,
                ' SnapPt keeps its earlier value.
                Call FindClosestPt(arrx, arry, SnapPt)
                Y = arry
                X = arrx
                InvToPt = SnapPt
                Dim m_DiffE As Double = East(InvToPt) - East(InvFromPt)
                Dim m_DiffN As Double = North(InvToPt) - North(InvFromPt)
                Dim m_Azimuth As Double
                Dim m_distance As Double
                ' InverseXY returns the azimuth and length of the east/north difference; only the
                ' length is reported.
                InverseXY(m_DiffE, m_DiffN, m_Azimuth, m_distance)
                ' Example: 2500 m shows 2.5 Km and 2500 × 3.28083333 / 5280 ≈ 1.6 Miles; 640 m
                ' shows 640 Meters and 2100 Feet. 3.28083333 is 39.37 / 12, feet per meter.
                If m_distance >= 1000 Then
                    'm_distance in meters
                    m_DiffN = m_distance / 1000
                    st = m_DiffN.ToString("####0.0")
                    st = st & " Km" & vbCrLf
                    m_DiffN = m_distance * 3.28083333333333 / 5280
                    st = st & m_DiffN.ToString("####0.0")
                    st = st & " Miles"
                    MsgBox(st)
                Else
                    st = m_distance.ToString("##0")
                    st = st & " Meters" & vbCrLf
                    m_DiffN = m_distance * 3.28083333333333
                    st = st & m_DiffN.ToString("###0")
                    st = st & " Feet"
                    MsgBox(st)
                End If
                ' Inverse mode lasts for one measurement; state and cursor are reset so the next
                ' press starts a drag.
                InvFromPt = 0
                InvToPt = 0
                InvToX = 0
                InvToY = 0
                Inversing = False
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
            ' MouseUp always clears Dragging, so in practice each press that reaches here starts a
            ' new drag.
            If Dragging = True Then
                Dragging = False
            Else
                Dragging = True
            End If
        ElseIf ButtonDown = 2 Then
            ' A right press cancels a pending inverse. If a loop is being collected it discards
            ' the picks; otherwise it snaps to the nearest point and opens the point menu there.
            Inversing = False
            If blnLoopCheck Then
                LoopIndex = 0
                ReDim arrLoopPt(0)
                blnLoopCheck = False
            Else
                ' The point menu is offered only when the application title is "Melvolio".
                If My.Application.Info.Title = "Melvolio" Then
                    Dim arrx, arry As Single
                    arrx = X
                    arry = Y
                    SnapPt = 0
                    Call FindClosestPt(arrx, arry, SnapPt)
                    Y = arry
                    X = arrx
                    ' Show takes screen coordinates; adding the click's client coordinates to the
                    ' form's outer corner places the menu near the cursor.
                    ContextMenuStrip1.Show(Me.Left + X, Me.Top + Y)
                End If
            End If
            Exit Sub
        End If
        Exit Sub
ErrorHandler:
        ' Runtime errors anywhere above end here; the message is shown and logged together with
        ' the loop error text, if any.
        MsgBox(Err.Description, vbExclamation)
        Call SaveErrorInfo(Err.Description, ErrString, Me.Name, "frmPlotTrans.Mousedown")
        Exit Sub
    End Sub

    Private Sub frmPlotTrans_MouseMove(ByVal sender As Object,
                                       ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Dim ButtonDown As Short = e.Button \ &H100000 ' \ = integer division
        Dim ShiftChk As Short = ModifierKeys \ &H10000
        Dim X As Single = e.X
        Dim Y As Single = e.Y
        ' While the form is tagged Edit, coordinate display and drag drawing are suspended.
        If Me.Tag = "Edit" Then Return
        Dim UTMNorth As Double
        Dim UTMEast As Double
        ' The title bar tracks the map position under the cursor, rounded to whole units, along
        ' with the zoom factor.
        Call ScrXYToUTM(X, Y, UTMNorth, UTMEast)
        Me.Text = "North = " & UTMNorth.ToString("##,###,###") & "  East = " & UTMEast.ToString("##,###,###") &
                  "  Zoom factor=" & Str(m_ZF)
        If Inversing = True Then
            ' Movement is tracked only once an inverse has a start point.
            If InvFromPt = 0 Then Exit Sub
            InvToX = X
            InvToY = Y
        ElseIf Dragging = True Then
            ' The band corner is clamped to the client area's left and top. Refresh repaints
            ' synchronously, erasing the previous band before the new one is drawn over the map.
            DragX2 = X
            If DragX2 < 0 Then DragX2 = 0
            DragY2 = Y
            If DragY2 < 0 Then DragY2 = 0
            Me.Refresh()
            Using ScrGraphics As Graphics = Me.CreateGraphics, m_Pen As New Pen(Color.Black, 1)
                m_Pen.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot
                ScrGraphics.DrawRectangle(m_Pen, DragX1, DragY1, DragX2 - DragX1, DragY2 - DragY1)
            End Using
        End If
    End Sub

    Private Sub frmPlotTrans_MouseUp(ByVal sender As Object,
                                     ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Dim ButtonDown As Short = e.Button \ &H100000 ' \ = integer division
        Dim CurrentRect As Rectangle
        Dim NewRectangle As RectangleF = New Rectangle(0, 0, 0, 0)
        Dim ShiftChk As Short = ModifierKeys \ &H10000 ' \ = integer division
        Dim X As Double = e.X
        Dim Y As Double = e.Y
        ' A release during inverse mode is ignored, and a release with no drag in progress has
        ' nothing to finish.
        If Inversing = True Then Exit Sub
        If Dragging = False Then Exit Sub
        Dragging = False
        Dim Dv As Double
        ' A click without horizontal movement recentres: the clicked pixel becomes m_ZoomX/m_ZoomY
        ' and the rectangle keeps its size around it. Example: m_URect.X 500000, Y 4200000, m_Res
        ' 2 and a click at (300, 200) give centre E 500600, N 4199600.
        If DragX1 = DragX2 Then ' no horizontal movement
            If ButtonDown = 1 Then
                m_ZoomX = m_URect.X + X * m_Res
                m_ZoomY = m_URect.Y - Y * m_Res
                Dim DrawingWidth As Double = m_URect.Width
                Dim DrawingHeight As Double = m_URect.Height
                Dim Leading As Double = m_ZoomX - DrawingWidth / 2
                Dim Ceiling As Double = m_ZoomY + DrawingHeight / 2
                m_URect = New RectangleF(CSng(Leading), CSng(Ceiling), CSng(DrawingWidth), CSng(DrawingHeight))
                Me.Refresh()
            End If
        Else
            ' Corners are swapped so (DragX1, DragY1) is the top-left, which allows dragging in
            ' any direction.
            If DragX1 > DragX2 Then
                Dv = DragX1
                DragX1 = DragX2
                DragX2 = Dv
            End If
            ' A drag with no vertical movement has zero height and cannot set a scale, so it only
            ' beeps.
            If DragY1 = DragY2 Then
                Beep()
            Else
                If DragY1 > DragY2 Then
                    Dv = DragY1
                    DragY1 = DragY2
                    DragY2 = Dv
                End If
                NewRectangle.X = DragX1
                NewRectangle.Y = DragY1
                NewRectangle.Width = DragX2 - DragX1
                NewRectangle.Height = DragY2 - DragY1
                ' The usable area excludes the 24-pixel header, matching the area OnPaint draws
                ' into.
                CurrentRect = ClientRectangle
                CurrentRect.Height -= 24
                CurrentRect.Y = CurrentRect.Top + 24
                ' The selection is reshaped to the window's proportions, keeping its width when
                ' the window is wider than tall and its height otherwise. Example: usable 1000 ×
                ' 600 (ratio 0.6) and a 200 × 50 drag give 200 × 120.
                Dim newRatio As Double = CurrentRect.Height / CurrentRect.Width
                If newRatio < 1 Then
                    NewRectangle.Height = NewRectangle.Width * newRatio
                Else
                    NewRectangle.Width = NewRectangle.Height / newRatio
                End If
                Dim dblWidth, dblHeight As Double
                Dim Ceiling, Leading As Double
                ' Pixel sizes become map sizes at the old scale, and the top-left corner is
                ' converted before the scale changes; the new scale then spreads the map width
                ' over the window. Continuing the example with m_Res 10: 2000 × 1200 map units and
                ' a new m_Res of 2.
                dblHeight = NewRectangle.Height * m_Res
                dblWidth = NewRectangle.Width * m_Res
                Call ScrXYToUTM(DragX1, DragY1, Ceiling, Leading)
                m_Res = dblWidth / CurrentRect.Width
                m_URect = New RectangleF(CSng(Leading), CSng(Ceiling), CSng(dblWidth), CSng(dblHeight))
                ' The zoom factor comes from bands that halve from 327680 down to 80 map units,
                ' one factor step per halving. The 2000-unit width above falls between 1280 and
                ' 2560, giving 9.
                If dblWidth > 327680 Then m_ZF = 1
                If (dblWidth < 327680 And dblWidth > 163840) Then m_ZF = 2
                If (dblWidth < 163840 And dblWidth > 81920) Then m_ZF = 3
                If (dblWidth < 81920 And dblWidth > 40960) Then m_ZF = 4
                If (dblWidth < 40960 And dblWidth > 20480) Then m_ZF = 5
                If (dblWidth < 20480 And dblWidth > 10240) Then m_ZF = 6
                If (dblWidth < 10240 And dblWidth > 5120) Then m_ZF = 7
                If (dblWidth < 5120 And dblWidth > 2560) Then m_ZF = 8
                If (dblWidth < 2560 And dblWidth > 1280) Then m_ZF = 9
                If (dblWidth < 1280 And dblWidth > 640) Then m_ZF = 10
                If (dblWidth < 640 And dblWidth > 320) Then m_ZF = 11
                If (dblWidth < 320 And dblWidth > 160) Then m_ZF = 12
                If (dblWidth < 160 And dblWidth > 80) Then m_ZF = 13
                If (dblWidth < 80) Then m_ZF = 14
                Me.Refresh()
            End If
        End If
    End Sub

    Public Sub mnuFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFind.Click
        Dim St As String = ""
        St = "Point not found!"
        Dim answer As String = ""
        answer = InputBox("Enter point number, PID, or designation:", "Find Point")
        Dim FoundPoint As Short
        ' Input below 10000 is tried as a point number first. Val of text starting with letters is
        ' 0, which counts as a number only if 0 lies within LowPt..HighPt, so such text normally
        ' drops to the PID and designation searches.
        If Val(answer) < 10000 Then FoundPoint = Val(answer)
        If FoundPoint >= LowPt And FoundPoint <= HighPt Then
            ' A zero northing marks a number with no loaded point, which leads to the not found
            ' message.
            If North(FoundPoint) <> 0 Then
                m_ZoomX = East(FoundPoint)
                m_ZoomY = North(FoundPoint)
                St = ""
            End If
        ElseIf Len(answer) = 6 And Not IsNumeric(Strings.Left(answer, 2)) And IsNumeric(Mid(answer, 3, 4)) And
                InStr(1, answer, " ") = 0 Then
            answer = UCase(answer)
            For i As Short = LowPt To HighPt
                If Pid(i) = answer Then
                    m_ZoomX = East(i)
                    m_ZoomY = North(i)
                    St = ""
                    Exit For
                End If
            Next
        Else
            answer = UCase(answer)
            For i As Short = LowPt To HighPt
                If Des(i) = answer Then
                    m_ZoomX = East(i)
                    m_ZoomY = North(i)
                    St = ""
                    Exit For
                End If
            Next
        End If
        ' The view is set to zoom factor 10 around the found point by scaling resolution and spans
        ' by 2 to the power of the gap. Example: from m_ZF 7 the gap is 3, so m_Res and both spans
        ' are divided by 8; from 12 they are multiplied by 4.
        If St = "" Then
            Dim Leading As Single = m_URect.Left
            Dim Ceiling As Single = m_URect.Top
            Dim DrawingWidth As Single = m_URect.Width
            Dim DrawingHeight As Single = m_URect.Height
            Dim Difference As Short = 10 - m_ZF
            If Difference > 0 Then
                m_Res /= 2 ^ Difference
                DrawingWidth /= CSng(2 ^ Difference)
                Leading = CSng(m_ZoomX - DrawingWidth / 2)
                DrawingHeight /= CSng(2 ^ Difference)
                Ceiling = CSng(m_ZoomY + DrawingHeight / 2)
            ElseIf Difference < 0 Then
                m_Res *= 2 ^ Math.Abs(Difference)
                DrawingWidth *= CSng(2 ^ Math.Abs(Difference))
                Leading = CSng(m_ZoomX - DrawingWidth / 2)
                DrawingHeight *= CSng(2 ^ Math.Abs(Difference))
                Ceiling = CSng(m_ZoomY + DrawingHeight / 2)
            Else
                Leading = CSng(m_ZoomX - DrawingWidth / 2)
                Ceiling = CSng(m_ZoomY + DrawingHeight / 2)
            End If
            m_ZF = 10
            m_URect = New RectangleF(Leading, Ceiling, DrawingWidth, DrawingHeight)
            Me.Refresh()
        Else
            MsgBox(St, vbOKOnly, "Find Point")
        End If
    End Sub

    Public Sub mnuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp.Click
        If My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\Melvolio.chm") Then _
            Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Melvolio.chm", HelpNavigator.Topic, "Plotting.htm")
    End Sub

    Public Sub mnuInverse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInverse.Click
        Inversing = True
        Cursor.Current = Cursors.Cross
        ' FindClosestPt returns at once for (0, 0), so SnapPt is left as it was and the inverse
        ' starts from the point last snapped by a right click; if none has been, InvFromPt is 0
        ' and MouseMove ignores movement.
        Call FindClosestPt(0, 0, SnapPt)
        InvFromPt = SnapPt
    End Sub

    Public Sub mnuPlot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPlot.Click
        On Error GoTo ErrorHandler
        Me.Cursor = Cursors.Default
        ' Forces a reload of the point file and a fit of the whole project on the next paint.
        m_blnInitial = True
        Me.Refresh()
        Return
ErrorHandler:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description)
        Call SaveErrorInfo(Err.Description, "", Me.Name, "mnuPlot.Click")
        Exit Sub
    End Sub

    Public Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    Public Sub mnuPlotGridTks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuPlotGridTks.Click
        'toggle plot lat lon ticks
        If mnuPlotGridTks.Checked = True Then
            mnuPlotGridTks.Checked = False
        Else
            mnuPlotGridTks.Checked = True
        End If
        ' SaveSetting stores the Boolean as text, which frmPlotTrans_Load converts back.
        SaveSetting(My.Application.Info.Title, Me.Name, "PlotGrid", mnuPlotGridTks.Checked)
    End Sub

    Public Sub mnuPltDes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPltDes.Click
        If mnuPltDes.Checked = True Then
            mnuPltDes.Checked = False
        Else
            mnuPltDes.Checked = True
        End If
        SaveSetting(My.Application.Info.Title, Me.Name, "PlotDes", mnuPltDes.Checked)
    End Sub

    Public Sub mnuPltNum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPltNum.Click
        ' Point number and PID labels are drawn at the same spot, so switching one on switches the
        ' other off; switching either off leaves both off.
        If mnuPltNum.Checked = True Then
            mnuPltNum.Checked = False
        Else
            mnuPltNum.Checked = True
            mnuPltPID.Checked = False
        End If
        SaveSetting(My.Application.Info.Title, Me.Name, "PlotNum", mnuPltNum.Checked)
    End Sub

    Public Sub mnuPltPID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPltPID.Click
        ' Mirror of the point number toggle: turning PIDs on turns numbers off.
        If mnuPltPID.Checked = True Then
            mnuPltPID.Checked = False
        Else
            mnuPltPID.Checked = True
            mnuPltNum.Checked = False
        End If
        SaveSetting(My.Application.Info.Title, Me.Name, "PlotPid", mnuPltPID.Checked)
    End Sub

    Public Sub mnuPltTitle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPltTitle.Click
        If mnuPltTitle.Checked = True Then
            mnuPltTitle.Checked = False
        Else
            mnuPltTitle.Checked = True
        End If
        SaveSetting(My.Application.Info.Title, Me.Name, "PlotTitle", mnuPltTitle.Checked)
    End Sub

    Public Sub mnuPrintProj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintProj.Click
        ' Prints the whole project fitted to the page: the form is resized to the chosen paper,
        ' refitted, and printed as an image with the menu hidden.
        Dim oPrinterSettings As New Printing.PrinterSettings()
        Try
            Dim intHeight As Integer
            Dim intWidth As Integer
            ' PageSettings margins are in hundredths of an inch, so 50 is half an inch.
            oPrinterSettings.DefaultPageSettings.Landscape = True
            oPrinterSettings.DefaultPageSettings.Margins.Left = 50
            oPrinterSettings.DefaultPageSettings.Margins.Top = 50
            oPrinterSettings.DefaultPageSettings.Margins.Bottom = 50
            oPrinterSettings.DefaultPageSettings.Margins.Right = 50
            frmMain.PD1.PrinterSettings = oPrinterSettings
            If frmMain.PD1.ShowDialog() <> DialogResult.OK Then Exit Sub
            ' Paper size is also in hundredths of an inch and is used here directly as pixels,
            ' less 100; landscape swaps width and height so the long side is horizontal. Example:
            ' 850 × 1100 paper in landscape gives a 1000 × 750 form.
            intWidth = oPrinterSettings.DefaultPageSettings.PaperSize.Width
            intHeight = oPrinterSettings.DefaultPageSettings.PaperSize.Height
            Me.WindowState = FormWindowState.Normal
            If oPrinterSettings.DefaultPageSettings.Landscape Then
                Me.Width = intHeight - 100
                Me.Height = intWidth - 100
            Else
                Me.Width = intWidth - 100
                Me.Height = intHeight - 100
            End If
            ' The resize above already sets m_blnInitial through the Resize handler; setting it
            ' again makes sure this refresh refits the whole project at the new size.
            m_blnInitial = True
            Me.Refresh()
            MainMenu1.Visible = False
            PrintForm1.PrinterSettings = frmMain.PD1.PrinterSettings
            PrintForm1.Print()
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ' The menu is shown again on every exit, including a cancelled dialog, because Exit
            ' Sub inside Try still runs Finally.
            MainMenu1.Visible = True
        End Try
    End Sub

    Public Sub mnuPrintView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuPrintView.Click
        ' Prints the current view at a fixed 950 × 750 form size. The view fields are saved first
        ' because resizing raises Resize, which sets m_blnInitial and repaints the whole project.
        Const standardX As Integer = 950
        Const standardY As Integer = 750
        Dim oPrinterSettings As New Printing.PrinterSettings()
        Dim SavedRes As Double
        Dim SavedZoomX As Double
        Dim SavedZoomY As Double
        Dim ZoomFactor As Single
        SavedRes = m_Res
        SavedZoomX = m_ZoomX
        SavedZoomY = m_ZoomY
        ZoomFactor = m_ZF
        Dim SavedRect As RectangleF = m_URect

        oPrinterSettings.DefaultPageSettings.Landscape = True
        oPrinterSettings.DefaultPageSettings.Margins.Left = 50
        oPrinterSettings.DefaultPageSettings.Margins.Top = 50
        oPrinterSettings.DefaultPageSettings.Margins.Bottom = 50
        oPrinterSettings.DefaultPageSettings.Margins.Right = 50
        frmMain.PD1.PrinterSettings = oPrinterSettings
        ' Cancelling the print dialog leaves the form and view unchanged.
        If frmMain.PD1.ShowDialog() <> DialogResult.OK Then Exit Sub
        Me.WindowState = FormWindowState.Normal
        ' The form is resized only when both dimensions differ from the standard. Afterwards the
        ' saved view is put back and m_blnInitial cleared, undoing the refit Resize triggered, so
        ' the print shows the same area as before.
        If Me.Width <> standardX And Me.Height <> standardY Then
            Me.Width = standardX
            Me.Height = standardY
            m_ZoomX = SavedZoomX
            m_ZoomY = SavedZoomY
            m_Res = SavedRes
            m_ZF = ZoomFactor
            m_URect = SavedRect
            m_blnInitial = False
            Me.Refresh()
        End If
        Try
            MainMenu1.Visible = False
            PrintForm1.PrinterSettings = frmMain.PD1.PrinterSettings
            PrintForm1.Print()
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            MainMenu1.Visible = True
        End Try
    End Sub

    Public Sub mnuZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuZoomIn.Click
        Dim CeilingPt As Double
        Dim LeadingPt As Double
        Dim DrawingWidth As Double = m_URect.Width
        Dim DrawingHeight As Double = m_URect.Height
        ' Each step halves m_Res and both spans around the stored centre m_ZoomX/m_ZoomY. Example:
        ' a 4000 × 2400 view becomes 2000 × 1200 with the same centre and m_ZF one higher.
        If m_ZF < 14 Then
            m_ZF += 1
            m_Res /= 2
            DrawingWidth /= 2
            LeadingPt = m_ZoomX - DrawingWidth / 2
            DrawingHeight /= 2
            CeilingPt = m_ZoomY + DrawingHeight / 2
            m_URect = New RectangleF(LeadingPt, CeilingPt, DrawingWidth, DrawingHeight)
            Me.Refresh()
        End If
    End Sub

    Public Sub mnuZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuZoomOut.Click
        Dim LeadingPt As Double
        Dim CeilingPt As Double
        Dim DrawingWidth As Double = m_URect.Width
        Dim DrawingHeight As Double = m_URect.Height
        ' Zooming out stops at factor 1 and never passes the whole-project factor m_MaxZoom: with
        ' m_MaxZoom 7 the last allowed step is from 8 to 7.
        If m_ZF > 1 And m_ZF > m_MaxZoom Then
            m_ZF -= 1
            m_Res *= 2
            DrawingWidth *= 2
            LeadingPt = m_ZoomX - DrawingWidth / 2
            DrawingHeight *= 2
            CeilingPt = m_ZoomY + DrawingHeight / 2
            m_URect = New RectangleF(LeadingPt, CeilingPt, DrawingWidth, DrawingHeight)
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Reads the coordinate file into the point arrays, indexed by point number, and sets LowPt and
    ''' HighPt. On a missing file or read error ErrMsg comes back non-empty and the arrays may be
    ''' partly filled.
    ''' </summary>
    Private Sub LoadPlotFile(ByRef ErrMsg As String)
        Dim St As String = ""
        On Error GoTo ErrorHandler
        LowPt = 10000
        HighPt = 0
        ErrMsg = ""
        Dim intFile As Short = FreeFile()
        If Not System.IO.File.Exists(gblAppDataFolder & "UTMCoords.dat") Then
            ErrMsg = "File not found!"
            Exit Sub
        End If
        ' The arrays start with one element and grow with ReDim Preserve whenever a higher point
        ' number appears, so afterwards their upper bound is HighPt. blnLndMk is not reset here;
        ' OnPaint clears it before calling.
        ReDim East(0)
        ReDim North(0)
        ReDim Pid(0)
        ReDim H(0)
        ReDim V(0)
        FileOpen(intFile, gblAppDataFolder & "UTMCoords.dat", OpenMode.Input, , , -1)
        While Not EOF(intFile)
            St = LineInput(intFile)
            ' Columns: point number 1-4, northing 6-13, easting 15-22, horizontal code 55,
            ' vertical code 57, landmark flag L at 59, PID 61-66. A blank line gives point number
            ' 0.
            Dim m_Pt As Short = Val(Strings.Left(St, 4))
            If m_Pt < LowPt Then LowPt = m_Pt
            If m_Pt > HighPt Then
                HighPt = m_Pt
                ReDim Preserve North(HighPt)
                ReDim Preserve East(HighPt)
                ReDim Preserve H(HighPt)
                ReDim Preserve V(HighPt)
                ReDim Preserve Pid(HighPt)
                ReDim Preserve blnLndMk(HighPt)
            End If
            North(m_Pt) = Val(Mid(St, 6, 8))
            East(m_Pt) = Val(Mid(St, 15, 8))
            H(m_Pt) = Trim(Mid(St, 55, 1))
            V(m_Pt) = Trim(Mid(St, 57, 1))
            If Mid(St, 59, 1) = "L" Then blnLndMk(m_Pt) = True
            Pid(m_Pt) = Trim(Mid(St, 61, 6))
        End While
        FileClose(intFile)
        Exit Sub
ErrorHandler:
        ' FileClose with no arguments closes every file opened with FileOpen, including intFile.
        FileClose()
        ErrMsg = ErrMsg & vbCrLf & Err.Description
        SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "LoadPlotFile")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Marks the four corners of a latitude/longitude box around the project with crosses and DMS
    ''' labels. HighNorth and LowEast are the northing of the view's top edge and the easting of its
    ''' west edge, as OnPaint passes them.
    ''' </summary>
    Public Sub PlotLatLonTicks(ByVal HighNorth As Double, ByVal LowEast As Double, ByVal e As PaintEventArgs)
        Dim arrLat(9999) As Double
        Dim arrLon(9999) As Double
        Dim DegreeLen As Short
        Dim MaxEl As Double
        Dim MaxLat As Double
        Dim i As Short
        Dim MinLatSec As Integer
        Dim MaxLatSec As Integer
        Dim m As Integer
        Dim m_name As String = ""
        Dim m_Pen As Pen = New Pen(Color.Black, 1)
        Dim m_Font As Font = New Font("Courier New", CSng("10"))
        Dim MaxLon As Double
        Dim MinLon As Double
        Dim TickE(4) As Double
        Dim TickN(4) As Double
        Dim NewRectangle As Rectangle
        Dim sFormat As StringFormat
        Dim Hemi1 As String = ""
        Dim Hemi2 As String = ""
        Dim size As SizeF
        Dim MinLat As Double
        Dim Convergence As Double
        Dim Zone As Short
        Dim X As Single
        Dim Y As Single
        Dim ZoneType As String = ""
        Dim ScaleFactor As Double
        ' GetLatLonLimits returns the project's latitude and longitude extent in degrees; the zone
        ' is taken from the first longitude it returns.
        Call GetLatLonLimits(DesFile, MinLat, MinLon, MaxLat, MaxLon, MaxEl, Hemi1, Hemi2, arrLat, arrLon)
        Dim InRadians As Double = DegToRad(arrLon(0))
        Call UTMConst(ZoneType, InRadians, Zone)
        ' Working in whole arc-seconds lets the bounds snap to a tick interval with integer Mod;
        ' the smaller of the two spans picks the interval.
        MinLatSec = CInt(MinLat * 3600)
        MaxLatSec = CInt(MaxLat * 3600)
        Dim MinLonSec As Integer = CInt(MinLon * 3600)
        Dim MaxLonSec As Integer = CInt(MaxLon * 3600)
        If MaxLatSec - MinLatSec < MaxLonSec - MinLonSec Then
            m = MaxLatSec - MinLatSec
        Else
            m = MaxLonSec - MinLonSec
        End If
        ' Select Case takes the first matching case, so a span of exactly 15 seconds gets 2, not
        ' 15. Example: a 400-second span gives 150.
        Select Case m
            Case Is < 5
                DegreeLen = 1
            Case 5 To 15
                DegreeLen = 2
            Case 15 To 59
                DegreeLen = 15
            Case 60 To 149
                DegreeLen = 60
            Case 150 To 449
                DegreeLen = 150
            Case Else
                DegreeLen = 450
        End Select
        If DegreeLen > 1 Then
            'adjust bounds to desired increment
            MinLatSec += DegreeLen
            MinLatSec -= MinLatSec Mod DegreeLen
            MinLonSec += DegreeLen
            MinLonSec -= MinLonSec Mod DegreeLen
            MaxLatSec -= MaxLatSec Mod DegreeLen
            MaxLonSec -= MaxLonSec Mod DegreeLen
        End If
        MinLat = MinLatSec / 3600
        MinLon = MinLonSec / 3600
        MaxLat = MaxLatSec / 3600
        MaxLon = MaxLonSec / 3600
        InRadians = DegToRad(MaxLat)
        Dim TempRad As Double = DegToRad(MaxLon)
        ' The second argument to GPPCTM is the latitude and the third the longitude. Corners: 1 is
        ' MaxLat/MaxLon, 2 is MaxLat/MinLon, 3 is MinLat/MaxLon, 4 is MinLat/MinLon.
        Call GPPCTM(ZoneType, InRadians, TempRad, TickN(1), TickE(1), Convergence, ScaleFactor)
        TempRad = DegToRad(MaxLat)
        InRadians = DegToRad(MinLon)
        Call GPPCTM(ZoneType, TempRad, InRadians, TickN(2), TickE(2), Convergence, ScaleFactor)
        InRadians = DegToRad(MinLat)
        TempRad = DegToRad(MaxLon)
        Call GPPCTM(ZoneType, InRadians, TempRad, TickN(3), TickE(3), Convergence, ScaleFactor)
        TempRad = DegToRad(MinLat)
        InRadians = DegToRad(MinLon)
        Call GPPCTM(ZoneType, TempRad, InRadians, TickN(4), TickE(4), Convergence, ScaleFactor)
        ' A corner is marked only when both its grid coordinates and the scale are positive; each
        ' mark is a 10-pixel cross, with the 24-pixel header offset added to Y.
        For i = 1 To 4
            If TickN(i) > 0 And TickE(i) > 0 And m_Res > 0 Then
                X = ((TickE(i) - LowEast) / m_Res)
                Y = ((HighNorth - TickN(i)) / m_Res) + 24
                e.Graphics.DrawLine(m_Pen, X - 5, Y, X + 5, Y)
                e.Graphics.DrawLine(m_Pen, X, Y - 5, X, Y + 5)
            End If
        Next i
        For i = 1 To 4
            If TickN(i) > 0 And TickE(i) > 0 And m_Res > 0 Then
                X = ((TickE(i) - LowEast) / m_Res)
                Y = ((HighNorth - TickN(i)) / m_Res) + 24
                ' Ticks 1 and 2 are on MaxLat and 3 and 4 on MinLat. The latitude label goes
                ' above the tick and the longitude label below.
                If i < 3 Then
                    RadToDMS(DegToRad(MaxLat), m_name, 5, 0, True, False)
                Else
                    RadToDMS(DegToRad(MinLat), m_name, 5, 0, True, False)
                End If
                size = e.Graphics.MeasureString(m_name, m_Font)
                NewRectangle = New Rectangle(X + 4, Y - 15, size.Width, size.Height)
                sFormat = New StringFormat
                sFormat.Alignment = StringAlignment.Near
                e.Graphics.DrawString(m_name, m_Font, Brushes.Black, NewRectangle, sFormat)
                ' Ticks 1 and 3 lie on MaxLon and ticks 2 and 4 on MinLon.
                If i = 1 Or i = 3 Then
                    RadToDMS(DegToRad(MaxLon), m_name, 5, 0, True, True)
                Else
                    RadToDMS(DegToRad(MinLon), m_name, 5, 0, True, True)
                End If
                size = e.Graphics.MeasureString(m_name, m_Font)
                NewRectangle = New Rectangle(X + 4, Y, size.Width, size.Height)
                sFormat = New StringFormat
                sFormat.Alignment = StringAlignment.Near
                e.Graphics.DrawString(m_name, m_Font, Brushes.Black, NewRectangle, sFormat)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Snaps a screen position to the nearest point with positive coordinates whose map distance is
    ''' under 500 units; Point changes only when one is found, and ties keep the lower point number.
    ''' Exactly (0, 0) returns at once without touching Point, which mnuInverse_Click relies on.
    ''' </summary>
    Private Sub FindClosestPt(ByRef ApproxX As Single, ByRef ApproxY As Single, ByRef Point As Short)
        On Error GoTo ErrorHandler
        Dim ApproxE As Double
        Dim ApproxN As Double
        If ApproxX = 0 And ApproxY = 0 Then
            Exit Sub
        Else
            ' The Single coordinates pass to the Integer parameters of ScrXYToUTM, so the position
            ' is rounded to whole pixels.
            Call ScrXYToUTM(ApproxX, ApproxY, ApproxN, ApproxE)
        End If
        Dim Diff1 As Double
        Dim Diff2 As Double
        Dim MinSep As Double = 500
        Dim NewLength As Double
        Dim k As Short
        For k = LowPt To HighPt
            If North(k) > 0 And East(k) > 0 Then
                Diff1 = North(k) - ApproxN
                Diff2 = East(k) - ApproxE
                NewLength = Math.Sqrt((Diff1 ^ 2) + (Diff2 ^ 2))
                If NewLength < MinSep Then
                    MinSep = NewLength
                    Point = k
                End If
            End If
        Next
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
        Call SaveErrorInfo(Err.Description, "", Me.Name, "FiledClosestPt")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Redraws the whole plot on every paint: on the first paint or when m_blnInitial is set it
    ''' reloads the points and fits the project, then draws the title, grid ticks, point symbols,
    ''' labels and connection lines.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' This Static hides the field of the same name and starts at 0, so the very first paint
        ' always runs the fitting branch.
        Static ScrnRatio As Double
        Dim Pt As Short
        MyBase.OnPaint(e)
        Dim m_Black = New Pen(Color.Black, 1)
        Dim m_Brush = New SolidBrush(Color.Black)
        Dim m_Blue = New Pen(Color.Blue, 1)
        Dim m_BBrush = New SolidBrush(Color.Blue)
        Dim m_Red = New Pen(Color.Red, 1)
        Dim m_RBrush = New SolidBrush(Color.Red)
        Dim m_Pink = New Pen(Color.Pink, 1)
        Dim m_PBrush = New SolidBrush(Color.Pink)
        Dim m_Purple = New Pen(Color.Purple, 1)
        Dim m_PurBrush = New SolidBrush(Color.Purple)
        Dim arrHistory(0) As String
        Dim blnShowB, blnShowID, blnShowNum As Boolean
        Dim NewRectangle As Rectangle
        Dim m_TextBrush As SolidBrush = New SolidBrush(Color.Black)
        Dim m_Slf As Font = New Font("Courier New", CSng("8"))
        Dim m_Mlf As Font = New Font("Courier New", CSng("10"))
        Dim m_Blf As Font = New Font("Courier New", CSng("12"))
        Dim m_Format As StringFormat = New StringFormat
        Dim DrawingWidth As Double
        Dim ErrString As String = ""
        Dim pt1 As Short
        Dim HighEast As Double
        Dim HighNorth As Double
        Dim Ord2 As Short
        Dim SdPlaces As String = ""
        Dim WestLim, LowNorth, DrawingHeight As Double
        Dim Item As Short
        Dim DrawableRectangle As Rectangle
        Dim SmPlaces As String = ""
        Dim sFormat As StringFormat
        Dim strFileType As String = ""
        Dim PrevPnt As String = ""
        Dim Size As SizeF
        Dim Text3 As String = ""
        Dim Pt2 As Short
        Dim XX As Single
        Dim PX As Single
        Dim PY As Single
        Dim YY As Single
        Dim PlotX(HighSSN) As Single
        Dim PlotY(HighSSN) As Single
        Dim Obj_id As Short
        Dim fn As String
        On Error GoTo ErrorHandler
        If mnuPltNum.Checked = True Then
            blnShowNum = True
        Else
            blnShowNum = False
        End If
        If mnuPltPID.Checked = True Then
            blnShowID = True
        Else
            blnShowID = False
        End If
        If mnuPltDes.Checked = True Then
            blnShowB = True
        Else
            blnShowB = False
        End If
        If ScrnRatio = 0 Then m_blnInitial = True
        NewRectangle = ClientRectangle
        NewRectangle.Height -= 24 'subtract height of MainMenu1
        NewRectangle.Y = NewRectangle.Y + 24 ' so that header text will not be obscured
        ' Height-to-width ratio of the drawable area, used to give the fitted project the window's
        ' proportions.
        ScrnRatio = NewRectangle.Height / NewRectangle.Width
        If m_blnInitial Then
            ' Arrays are cleared before reloading so values from an earlier load do not survive
            ' where the new file has no record; blnLndMk in particular is not cleared by
            ' LoadPlotFile.
            Array.Clear(blnLndMk, 0, blnLndMk.Length)
            Array.Clear(Pid, 0, Pid.Length)
            Array.Clear(East, 0, East.Length)
            Array.Clear(H, 0, H.Length)
            Array.Clear(North, 0, North.Length)
            Array.Clear(V, 0, V.Length)
            Call LoadPlotFile(ErrString)
            If ErrString <> "" Then
                MsgBox(ErrString, vbOKOnly, "Load Plot File")
                Exit Sub
            End If
            Me.BackColor = Color.White
            Me.ForeColor = Color.Black
            ' Extents start at 10,000,000 and 0 so the first point with a non-zero northing
            ' replaces them; points with a zero northing are skipped.
            LowNorth = 10000000
            WestLim = 10000000
            HighNorth = 0
            HighEast = 0
            For Item = LowPt To HighPt
                If North(Item) <> 0 Then
                    If North(Item) > HighNorth Then HighNorth = North(Item)
                    If North(Item) < LowNorth Then LowNorth = North(Item)
                    ' HighEast collects the largest east value and WestLim the smallest.
                    If East(Item) > HighEast Then HighEast = East(Item)
                    If East(Item) < WestLim Then WestLim = East(Item)
                End If
            Next Item
            m_ZoomX = (WestLim + HighEast) / 2
            m_ZoomY = (LowNorth + HighNorth) / 2
            ' DrawingHeight holds the north-south span and DrawingWidth the east-west span.
            DrawingHeight = HighNorth - LowNorth
            DrawingWidth = HighEast - WestLim
            ' The smaller span is stretched to the window's proportions. Example: spans 4000 east
            ' by 3000 north with ratio 0.6 give 4000 × 0.6 = 2400 < 3000, so the width becomes
            ' 3000 / 0.6 = 5000.
            If DrawingWidth * ScrnRatio < DrawingHeight Then
                DrawingWidth = DrawingHeight / ScrnRatio
            Else
                DrawingHeight = DrawingWidth * ScrnRatio
            End If
            ' The scale is 10 percent coarser than an exact fit and the spans grow 5 percent,
            ' leaving a margin around the outer points. Continuing: a 1000-pixel width gives m_Res
            ' 5.5 and a 5250 × 3150 rectangle.
            If DrawingWidth > 0 And NewRectangle.Width > 0 Then m_Res = DrawingWidth / (NewRectangle.Width) * 1.1
            DrawingWidth *= 1.05
            DrawingHeight *= 1.05
            ' From here WestLim is the view's west edge and LowNorth its north (top) edge, which
            ' every drawing step below measures from.
            WestLim = m_ZoomX - DrawingWidth / 2
            LowNorth = m_ZoomY + DrawingHeight / 2
            m_URect = New RectangleF(WestLim, LowNorth, DrawingWidth, DrawingHeight)
            ' m_MaxZoom uses the same bands as MouseUp; the 5250-unit example falls between 5120
            ' and 10240, giving 7.
            If DrawingWidth > 327680 Then m_MaxZoom = 1
            If (DrawingWidth < 327680 And DrawingWidth > 163840) Then m_MaxZoom = 2
            If (DrawingWidth < 163840 And DrawingWidth > 81920) Then m_MaxZoom = 3
            If (DrawingWidth < 81920 And DrawingWidth > 40960) Then m_MaxZoom = 4
            If (DrawingWidth < 40960 And DrawingWidth > 20480) Then m_MaxZoom = 5
            If (DrawingWidth < 20480 And DrawingWidth > 10240) Then m_MaxZoom = 6
            If (DrawingWidth < 10240 And DrawingWidth > 5120) Then m_MaxZoom = 7
            If (DrawingWidth < 5120 And DrawingWidth > 2560) Then m_MaxZoom = 8
            If (DrawingWidth < 2560 And DrawingWidth > 1280) Then m_MaxZoom = 9
            If (DrawingWidth < 1280 And DrawingWidth > 640) Then m_MaxZoom = 10
            If (DrawingWidth < 640 And DrawingWidth > 320) Then m_MaxZoom = 11
            If (DrawingWidth < 320 And DrawingWidth > 160) Then m_MaxZoom = 12
            If (DrawingWidth < 160 And DrawingWidth > 80) Then m_MaxZoom = 13
            If (DrawingWidth < 80) Then m_MaxZoom = 14
            ' The zoom factor is log2(535 / m_Res), rounded on conversion to Short: m_Res 5.5
            ' gives log2(97.3) ≈ 6.6, so 7, while m_Res near 0.52 gives 10, the level Find zooms
            ' to.
            m_ZF = Math.Log(535 / m_Res) / Math.Log(2)
            m_blnInitial = False
        Else
            ' On other paints the stored view is used unchanged.
            WestLim = m_URect.Left
            LowNorth = m_URect.Top
        End If
        If mnuPltTitle.Checked = True Then
            ' The title is centred horizontally at the bottom of the drawable area and drawn
            ' trimmed to 70 characters.
            PX = NewRectangle.Width \ 2
            PY = NewRectangle.Height
            Size = New SizeF
            Size = e.Graphics.MeasureString(gblProjTitle, m_Blf)
            DrawableRectangle = New Rectangle(PX - CLng(Size.Width) \ 2, PY, Size.Width + 1, Size.Height)
            sFormat = New StringFormat
            sFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Trim(Strings.Left(gblProjTitle, 70)), m_Blf, Brushes.Black, DrawableRectangle, sFormat)
        End If
        If mnuPlotGridTks.Checked = True Then
            Call PlotLatLonTicks(LowNorth, WestLim, e)
        End If
        ' Each point maps to pixels with the same formula as UTMToScrXY plus the 24-pixel header
        ' offset; points with coordinates at or below 0.01 are not drawn. The 10-pixel square
        ' around it frames the vertical symbol.
        For Obj_id = LowPt To HighPt
            If North(Obj_id) > 0.01 And East(Obj_id) > 0.01 Then
                PX = ((East(Obj_id) - WestLim) / m_Res)
                PY = ((LowNorth - North(Obj_id)) / m_Res) + 24
                DrawableRectangle = New Rectangle(PX - 5, PY - 5, 10, 10)
                'horizontal control
                If H(Obj_id) <> "" And H(Obj_id) <> "X" And H(Obj_id) <> "W" And Not blnLndMk(Obj_id) Then
                    Select Case H(Obj_id)
                        Case "A", "0", "N"
                            'Unknown vertical/no horizontal
                            e.Graphics.DrawLine(m_Pink, PX - 5, PY + 3, PX, PY - 5)
                            e.Graphics.DrawLine(m_Pink, PX, PY - 5, PX + 5, PY + 3)
                            e.Graphics.DrawLine(m_Pink, PX + 5, PY + 3, PX - 5, PY + 3)
                        Case "1"
                            e.Graphics.DrawLine(m_Blue, PX - 5, PY + 3, PX, PY - 5)
                            e.Graphics.DrawLine(m_Blue, PX, PY - 5, PX + 5, PY + 3)
                            e.Graphics.DrawLine(m_Blue, PX + 5, PY + 3, PX - 5, PY + 3)
                        Case "2"
                            e.Graphics.DrawLine(m_Red, PX - 5, PY + 3, PX, PY - 5)
                            e.Graphics.DrawLine(m_Red, PX, PY - 5, PX + 5, PY + 3)
                            e.Graphics.DrawLine(m_Red, PX + 5, PY + 3, PX - 5, PY + 3)
                        Case "3"
                            e.Graphics.DrawLine(m_Black, PX - 5, PY + 3, PX, PY - 5)
                            e.Graphics.DrawLine(m_Black, PX, PY - 5, PX + 5, PY + 3)
                            e.Graphics.DrawLine(m_Black, PX + 5, PY + 3, PX - 5, PY + 3)
                    End Select
                End If
                'vertical control
                If blnLndMk(Obj_id) Then
                    e.Graphics.DrawEllipse(m_Black, DrawableRectangle)
                Else
                    If V(Obj_id) <> "" Then
                        Select Case V(Obj_id)
                            Case "1"
                                If blnEBM(Obj_id) = True Then
                                    e.Graphics.FillRectangle(m_BBrush, DrawableRectangle)
                                Else
                                    e.Graphics.DrawRectangle(m_Blue, DrawableRectangle)
                                End If
                            Case "2"
                                If blnEBM(Obj_id) = True Then
                                    e.Graphics.FillRectangle(m_RBrush, DrawableRectangle)
                                Else
                                    e.Graphics.DrawRectangle(m_Red, DrawableRectangle)
                                End If
                            Case "3"
                                If blnEBM(Obj_id) = True Then
                                    e.Graphics.FillRectangle(m_Brush, DrawableRectangle)
                                Else
                                    e.Graphics.DrawRectangle(m_Black, DrawableRectangle)
                                End If
                        End Select
                    ElseIf V(Obj_id) = "" Then
                        If H(Obj_id) = "" Or H(Obj_id) = "W" Or H(Obj_id) = "X" Or H(Obj_id) = "4" Then
                            e.Graphics.DrawLine(m_Black, PX - 5, PY - 5, PX + 5, PY + 5)
                            e.Graphics.DrawLine(m_Black, PX - 5, PY + 5, PX + 5, PY - 5)
                        End If
                    End If
                End If
                ' Point number and PID labels share the spot above and right of the symbol; the
                ' designation goes below right.
                If blnShowNum = True Then
                    Size = New SizeF
                    Size = e.Graphics.MeasureString(Obj_id.ToString, m_Slf)
                    DrawableRectangle = New Rectangle(PX + 4, PY - 20, Size.Width + 1, Size.Height)
                    sFormat = New StringFormat
                    sFormat.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(Obj_id.ToString, m_Slf, Brushes.Black, DrawableRectangle, sFormat)
                End If
                If blnShowID = True Then
                    Size = New SizeF
                    Size = e.Graphics.MeasureString(Pid(Obj_id).ToString, m_Slf)
                    DrawableRectangle = New Rectangle(PX + 4, PY - 20, Size.Width + 1, Size.Height)
                    sFormat = New StringFormat
                    sFormat.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(Pid(Obj_id).ToString, m_Slf, Brushes.Black, DrawableRectangle, sFormat)
                End If
                If blnShowB = True Then
                    Size = New SizeF
                    Size = e.Graphics.MeasureString(Des(Obj_id).ToString, m_Slf)
                    DrawableRectangle = New Rectangle(PX + 4, PY + 4, Size.Width + 1, Size.Height)
                    sFormat = New StringFormat
                    sFormat.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(Des(Obj_id).ToString, m_Slf, Brushes.Black, DrawableRectangle, sFormat)
                End If
            End If
        Next Obj_id
        'If line file has been generated by bbobs connection then draw it
        If Not System.IO.File.Exists(gblAppDataFolder & "Connection.tmp") Then
            If System.IO.File.Exists(AbsFile) Then
                Call frmMain.ReadBbkObs(Pt, False)
            End If
            If Pt > 0 Then Exit Sub
        Else
            If FileLen(gblAppDataFolder & "Connection.tmp") = 0 Then
                Kill(gblAppDataFolder & "Connection.tmp")
            End If
        End If
        fn = gblAppDataFolder & "Connection.tmp"
        Call FTA(fn, arrHistory, strFileType, ErrString, False)
        If ErrString <> "" Then Exit Sub
        ' ensure that association is pt to pt, not pt to azimuth
        Ord2 = LBound(arrHistory)
        For Pt = Ord2 To UBound(arrHistory)
            ' Each record is rewritten so the lower point number comes first, tagged F when it
            ' already did and B when swapped: a record starting 0012 0005 becomes 0005 0012 B.
            ' Sorting then brings records for the same pair together.
            If Val(Strings.Left(arrHistory(Pt), 4)) < Val(Mid(arrHistory(Pt), 6, 4)) Then
                arrHistory(Pt) &= " F"
            Else
                arrHistory(Pt) = Mid(arrHistory(Pt), 6, 4) & " " & Strings.Left(arrHistory(Pt), 4) & " B"
            End If
        Next Pt
        'discover lines recorded in tmp file and put in array to sort
        Array.Sort(arrHistory)
        Ord2 = LBound(arrHistory)
        For Pt = Ord2 To UBound(arrHistory)
            ' Identical consecutive records are drawn once. The first record of a pair is dashed;
            ' a further record with the same nine-character pair, such as 0005 0012 F after 0005
            ' 0012 B, redraws the line solid.
            If arrHistory(Pt) = PrevPnt Then
                'string already processed
            Else
                m_Black.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                If Strings.Left(arrHistory(Pt), 9) = Strings.Left(PrevPnt, 9) Then m_Black.DashStyle = _
                    System.Drawing.Drawing2D.DashStyle.Solid
                pt1 = Val(Strings.Left(arrHistory(Pt), 4))
                Pt2 = Val(Mid(arrHistory(Pt), 6, 4))
                ' Both point numbers are tested against the array bounds.
                If UBound(East) >= pt1 And UBound(East) >= Pt2 Then
                    PX = ((East(pt1) - WestLim) / m_Res)
                    PY = ((LowNorth - North(pt1)) / m_Res) + 24
                    XX = ((East(Pt2) - WestLim) / m_Res)
                    YY = ((LowNorth - North(Pt2)) / m_Res) + 24
                    ' Point number 0 is skipped, and PrevPnt advances only for records whose
                    ' points fit within the arrays.
                    If pt1 > 0 And Pt2 > 0 Then e.Graphics.DrawLine(m_Black, PX, PY, XX, YY)
                    PrevPnt = arrHistory(Pt)
                End If
            End If
        Next Pt
        ' After drawing, the title bar shows the centre of the view and the zoom factor.
        Me.Text = "North = " & (m_URect.Top - m_URect.Height \ 2).ToString("##,###,###") & "  East = " & _
                  (m_URect.Left + m_URect.Width \ 2).ToString("##,###,###") & "  Zoom factor=" & _
                  Str(m_ZF)
        ' Otherwise execution continues into the handler below, which reports and logs ErrString.
        If ErrString = "" Then Exit Sub
ErrorHandler:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description & vbCrLf & ErrString, vbOKOnly + vbExclamation, "Plot")
        Call SaveErrorInfo(Err.Description, ErrString, Me.Name, "OnPaint")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Converts a pixel position to map coordinates from the top-left of m_URect and m_Res, with
    ''' northing falling as Y grows. Example: m_URect at E 500000, N 4200000 with m_Res 2 maps pixel
    ''' (100, 50) to E 500200, N 4199900. No header offset is applied.
    ''' </summary>
    Private Sub ScrXYToUTM(ByVal X As Integer, ByVal Y As Integer, ByRef UTMNorth As Double, ByRef UTMEast As Double)
        UTMNorth = m_URect.Y - Y * m_Res
        UTMEast = m_URect.X + X * m_Res
    End Sub

    ''' <summary>
    ''' Inverse of ScrXYToUTM, rounding to whole pixels; with a scale that is zero or negative it
    ''' returns (0, 0). The 24-pixel header offset is left to callers.
    ''' </summary>
    Private Sub UTMToScrXY(ByVal UTMNorth As Double, ByVal UTMEast As Double, ByRef X As Integer, ByRef Y As Integer)
        If m_Res > 0 Then
            X = ((UTMEast - m_URect.X) / m_Res)
            Y = ((UTMNorth - m_URect.Y) / (-m_Res))
        Else
            X = 0
            Y = 0
        End If
    End Sub

    Private Sub frmPlotTrans_MouseWheel(ByVal sender As Object,
                                        ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        'On the mouse wheel turning away from the user, display is zoomed in or out
        Dim CeilingPt As Double
        Dim LeadingPt As Double
        Dim DrawingWidth As Double
        Dim DrawingHeight As Double
        Dim X As Double = e.X
        Dim Y As Double = e.Y
        'X,Y = coordinates of the current cursor position, e.g., prior to zoom
        m_ZoomX = m_URect.X + X * m_Res
        m_ZoomY = m_URect.Y - Y * m_Res
        DrawingWidth = m_URect.Width
        DrawingHeight = m_URect.Height
        ' The map point under the cursor becomes the new centre, so it moves to the middle of the
        ' window as the scale halves (positive delta) or doubles, within the same 14 and m_MaxZoom
        ' limits as the zoom menu items.
        If e.Delta > 1 Then 'zoom in closer
            If m_ZF < 14 Then
                m_ZF += 1
                m_Res /= 2
                DrawingWidth /= 2
                LeadingPt = m_ZoomX - DrawingWidth / 2
                DrawingHeight /= 2
                CeilingPt = m_ZoomY + DrawingHeight / 2
                m_URect = New RectangleF(LeadingPt, CeilingPt, DrawingWidth, DrawingHeight)
            End If
        Else
            If m_ZF > 1 And m_ZF > m_MaxZoom Then
                m_ZF -= 1
                m_Res *= 2
                DrawingWidth *= 2
                LeadingPt = m_ZoomX - DrawingWidth / 2
                DrawingHeight *= 2
                CeilingPt = m_ZoomY + DrawingHeight / 2
                m_URect = New RectangleF(LeadingPt, CeilingPt, DrawingWidth, DrawingHeight)
            End If
        End If
        Me.Refresh()
    End Sub

    Private Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object,
                                              ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) _
        Handles ContextMenuStrip1.ItemClicked
        Dim DescRead As Short
        Dim i As Short
        Dim MsgString As String = ""
        On Error GoTo ErrorHandler
        ' Items are told apart by their displayed text; every action needs a point snapped by the
        ' right click that opened the menu.
        ContextMenuStrip1.Hide()
        If SnapPt = 0 Then Exit Sub
        Select Case e.ClickedItem.ToString
            Case "D-Sheet"
                ' ReadRecord loads the point's description record into Desc; the datasheet is
                ' written to a temporary file, with six spaces in place of an empty PID, and shown
                ' in the viewer.
                Call ReadRecord(DesFile, DescRead, SnapPt)
                Dim FN As Short = FreeFile()
                FileOpen(FN, gblAppDataFolder & "temp.$$$", OpenMode.Output, OpenAccess.Write, OpenShare.Shared, -1)
                If Trim(Desc.Pid) = "" Then
                    Call ExportDsdata(Space(6), i, FN, MsgString)
                Else
                    Call ExportDsdata(Desc.Pid, i, FN, MsgString)
                End If
                FileClose(FN)
                Call ViewFile(gblAppDataFolder & "temp.$$$", True, 0, "Preliminary Datasheet for " & Desc.Pid, "P", False, False, False)
            Case "GPPC"
                With frmGPPC
                    .Show()
                    .cboSource.Focus()
                    ' The source box gets the point number as four digits, and the Tab keystroke
                    ' moves focus on to the next control.
                    .cboSource.Text = Format(SnapPt, "0000")
                    SendKeys.Send("{tab}")
                End With
            Case "Inverse"
                ' Starts inverse mode from the snapped point; the next left click picks the end
                ' point.
                Inversing = True
                InvFromPt = SnapPt
            Case "Point Data"
                Dim DataString As String = ""
                DataString = "Pt# " & SnapPt.ToString & vbCrLf & "Desig " & Des(SnapPt).ToString & vbCrLf & _
                             "North " & North(SnapPt).ToString & vbCrLf & "East " & East(SnapPt).ToString
                MsgBox(DataString)
            Case "Delete"
                ' The default button is No. A failure from DeleteRecord or Compress, reported
                ' through MsgString, goes to the handler, which closes open files and shows and
                ' logs it.
                If MsgBox("Warning-this will delete " & Des(SnapPt) & " from the .des file." & vbCrLf & "Continue?",
                          vbYesNo + vbDefaultButton2, "Delete Description") = vbNo Then Exit Sub
                Call DeleteRecord(DesFile, SnapPt, MsgString)
                If MsgString <> "" Then GoTo ErrorHandler
                MsgBox("Description deleted!")
                Call Compress(DesFile, MsgString)
                If MsgString <> "" Then GoTo ErrorHandler
                Me.Refresh()
            Case Else
                Exit Sub
        End Select
        Exit Sub
ErrorHandler:
        FileClose()
        MsgBox(Err.Description & vbCrLf & MsgString)
        Call SaveErrorInfo(Err.Description, MsgString, Me.Name, "ContextMenuStrip1.ItemClicked")
    End Sub

    Private Sub frmPlotTrans_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Any size change refits the whole project at the next paint, so the current zoom is lost;
        ' mnuPrintView_Click restores its view afterwards for this reason.
        m_blnInitial = True
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Sums recorded section distances and differences along the picked loop and reports the total
    ''' length and the closure. arrLoopPt(0) holds no pick, so the array's upper bound counts the
    ''' picks, the last being a repeat of the first.
    ''' </summary>
    Public Sub ComputeLoop(ByRef ErrMsg As String)
        Dim arrLines(0) As String
        Dim arrDatum(0) As String
        Dim j, k As Integer
        Dim m_SectionDist As Double
        Dim m_SectionDiff As Double
        Dim FromPt, ToPt As Integer
        Dim SecondaryErrMsg As String = ""
        Dim strFileType As String = ""
        On Error GoTo ErrorHandler
        If UBound(arrLoopPt) < 2 Then
            ErrMsg = "At least 3 points must be selected!"
            Exit Sub
        End If
        If My.Computer.FileSystem.FileExists(AbsFile) = False Then
            ErrMsg = ".hgz file not found."
            Exit Sub
        Else
            ' FTA reads AbsFile into lines and GetConLandScape turns them into section records:
            ' from point in columns 1-4, to point 6-9, distance from column 11 and difference from
            ' column 18.
            Call FTA(AbsFile, arrLines, strFileType, ErrMsg, False)
            If ErrMsg <> "" Then Exit Sub
        End If
        Call GetConLandScape(arrLines, arrDatum, ErrMsg)
        If ErrMsg <> "" Then Exit Sub
        FromPt = arrLoopPt(1)
        Dim DiffSum As Double
        Dim DistSum As Double
        For k = 2 To UBound(arrLoopPt)
            ToPt = arrLoopPt(k)
            ' A zero entry ends the walk early.
            If ToPt = 0 Then Exit For
            m_SectionDist = 0
            m_SectionDiff = 0
            ' A section recorded in the opposite direction counts with its difference negated, so
            ' the sum follows the picked direction round the loop.
            For j = LBound(arrDatum) To UBound(arrDatum)
                'look for section recorded
                If Val(Strings.Left(arrDatum(j), 4)) = FromPt And Val(Mid(arrDatum(j), 6, 4)) = ToPt Then
                    m_SectionDist = Val(Mid(arrDatum(j), 11, 8))
                    m_SectionDiff = Val(Mid(arrDatum(j), 18, 10))
                    Exit For
                ElseIf Val(Strings.Left(arrDatum(j), 4)) = ToPt And Val(Mid(arrDatum(j), 6, 4)) = FromPt Then
                    m_SectionDist = Val(Mid(arrDatum(j), 11, 8))
                    m_SectionDiff = Val(Mid(arrDatum(j), 18, 10)) * -1
                    Exit For
                End If
            Next
            ' A leg with no recorded section, or a zero distance, abandons the loop and clears the
            ' picks.
            If m_SectionDist = 0 Then
                MsgBox("Section not found from " & FromPt.ToString & " to " & ToPt.ToString)
                ReDim arrLoopPt(0)
                LoopIndex = 0
                Me.Refresh()
                Exit Sub
            Else
                DistSum += m_SectionDist
                DiffSum += m_SectionDiff
                FromPt = ToPt
            End If
        Next
        ' Distance is reported in km to three places and the summed difference times 1000 in mm.
        ' Example: legs 1.2, 0.8 and 1.5 with differences 0.0021, -0.0013 and -0.0005 give 3.500
        ' KM and 0.30 MM.
        MsgBox("Total distance: " & Fmt(DistSum, "#0.000") & " KM" & vbCrLf &
               "Closure: " & Fmt(DiffSum * 1000, "######0.00") & " MM", vbOKOnly, "Loop Closure")
        blnLoopCheck = False
        ReDim arrLoopPt(0)
        LoopIndex = 0
        Me.Refresh()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description & vbCrLf & ErrMsg, vbExclamation + vbOKOnly)
        Call SaveErrorInfo(Err.Description, ErrMsg, Me.Name, "ComputeLoop")
    End Sub
End Class
