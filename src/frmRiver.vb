' Records a river-crossing levelling session as lines appended to one .lvl text file, whose path
' is kept in the shared strRiverLVL. The menu handlers create or open that file and set
' strNearSide. Each step button seeds frmlvlEditor with a record that starts with a type letter
' (R, I, C, T, X or N). When the editor hands back a Tag other than empty or "Canceled", the line
' is appended to the file and echoed in txtComp. Buttons are enabled one step at a time, and the
' zenith step passes the text and side to frmZenith.
Imports VB = Microsoft.VisualBasic

Public Class frmRiver

    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        Dim l As DateTime = Now
        Dim hFC As Integer, TS As String = "", L1 As String = "", L3 As String = "", L4 As String = "", eq As String = "", em As String = "", es As String = ""
        Dim strDate As String = VB.Format(Now, "yyMMdd")
        On Error GoTo ErrHandler
        ' The editor gets just the type letter "R" and fills in the rest of the start record; its
        ' result comes back through frmlvlEditor.Tag.
        TS = "R"
        Call frmlvlEditor.SetUpForm(TS, 1)
        frmlvlEditor.ShowDialog()
        ' An empty Tag or "Canceled" means the user wrote nothing, so the file and txtComp are
        ' left untouched.
        If (frmlvlEditor.Tag <> "") And frmlvlEditor.Tag <> "Canceled" Then
            hFC = FreeFile()
            ' Append mode creates the file if it does not exist yet, so the first record written
            ' here is what actually creates the file named in mnuNewLvl.
            FileOpen(hFC, strRiverLVL, OpenMode.Append)
            PrintLine(hFC, frmlvlEditor.Tag)
            ' FileClose with no argument closes every file opened with FileOpen, not only hFC.
            FileClose()
            txtComp.Text = txtComp.Text & frmlvlEditor.Tag & vbCrLf
        End If
        ' These three steps are enabled once Start has been clicked, whether or not a start record
        ' was saved.
        btnLevelInst.Enabled = True
        btnCollimation.Enabled = True
        btnTheo.Enabled = True
        Exit Sub
ErrHandler:
        ' Closing all files first means a failed PrintLine does not leave the .lvl file locked for
        ' the next append.
        FileClose()
        MsgBox(Err.Description, , "Start River Crossing")
        SaveErrorInfo(Err.Description, "", Me.Name, "btnStart.Click")
    End Sub

    Private Sub mnuNewLvl_Click(sender As Object, e As EventArgs) Handles mnuNewLvl.Click
        Dim ec As String = ""
        Dim bbkDir As String = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "c:\")
        Dim strDate As String = VB.Format(Today, "yyMMdd")
        Dim rn As String = ""
        On Error GoTo ErrHandler
        ' Falls back to c:\ when the saved BbkDirectory setting points to a folder that is
        ' missing.
        If My.Computer.FileSystem.DirectoryExists(bbkDir) Then SFD1.InitialDirectory = bbkDir Else SFD1.InitialDirectory = "c:\"
        ' The running text is lowercased and may be empty; it becomes part of the file name.
        rn = LCase(vb.InputBox("Enter Running:", "Occasion"))
L1:
        ' The prompt repeats until the answer is a or b; an empty answer, which is also what
        ' InputBox returns on Cancel, leaves without creating anything. For example "B" is
        ' lowercased to "b" and accepted, while "c" asks again.
        strNearSide = LCase(VB.InputBox("Enter near side (A or B)", "Occupied Side"))
        Select Case strNearSide
            Case "a", "b"
            Case ""
                Exit Sub
            Case Else
                GoTo L1
        End Select
        ' The name is today as yyMMdd, a hyphen, the running text and the side, so running "2" on
        ' side b gives "<yyMMdd>-2b.lvl". This relative path is resolved against the current
        ' working directory, not SFD1's folder.
        If System.IO.File.Exists(strDate & "-" & rn & strNearSide & ".lvl") Then
            ' The default button is No, so pressing Enter keeps the existing file.
            If MsgBox("File exists." & vbNewLine & "Overwrite?", vbYesNo + vbDefaultButton2, "Create New River Crossing File") = vbYes Then
                FileIO.FileSystem.DeleteFile(strDate & "-" & rn & strNearSide & ".lvl", FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
            Else
                Exit Sub
            End If
        End If
        With SFD1
            .Filter = "(*.lvl)|*.lvl"
            .FileName = strDate & "-" & rn & strNearSide & ".lvl"
            .Title = "Create .lvl File"
            .DefaultExt = "lvl"
            ' Cancelling here leaves strRiverLVL unchanged, but strNearSide has already taken the
            ' new side.
            If .ShowDialog = DialogResult.Cancel Then Exit Sub
        End With
        ' The zenith form compares the side with "A" and "B", as mnuOpenLvl sets it.
        strNearSide = UCase(strNearSide)
        ' Prepares frmZenith for the first set, starting with a backsight, and stamps the start
        ' time as HHmm.
        With frmZenith
            .txtOccSide.Text = strNearSide
            .txtTargSep.Text = strATargSep
            .txtSetNum.Text = "1"
            .cboBSFS.Text = "BS"
            .txtStartTime.Text = VB.Format(Now, "HHmm")
            .txtTargSep.Focus()
            .btnComp.Enabled = False
            .btnSave.Enabled = False
            .btnShoot.Enabled = True
        End With
        ' Lowercasing the path matters because mnuOpenLvl looks for a lowercase "a.lvl" ending to
        ' recover the side.
        strRiverLVL = LCase(SFD1.FileName)
        Me.Text = strRiverLVL
        ' Only Start is enabled here; the other steps follow once the start record is written.
        btnStart.Enabled = True
        Exit Sub
ErrHandler:
        FileClose()
        MsgBox(Err.Description & vbNewLine & ec)
        SaveErrorInfo(Err.Description, ec, Me.Name, "mnuNewlvl.Click")
    End Sub

    Private Sub btnLevelInst_Click(sender As Object, e As EventArgs) Handles btnLevelInst.Click
        Dim strRec As String = "", C As Integer
        ' Every field is seeded from the saved defaults, with fallbacks such as CM units, a C
        ' temperature scale and a probe height of 1.3.
        Dim InstCode As String = GetSetting(My.Application.Info.Title, "Defaults", "InstCode", "")
        Dim InstSerial As String = GetSetting(My.Application.Info.Title, "Defaults", "InstSerial", "")
        Dim InstStadiaFactor As String = GetSetting(My.Application.Info.Title, "Defaults", "InstStadiaFactor", "")
        Dim InstStadiaCode As String = GetSetting(My.Application.Info.Title, "Defaults", "InstStadiaCode", "F")
        Dim ColApp As String = GetSetting(My.Application.Info.Title, "Defaults", "ColApp", "Y")
        Dim Rod1Code As String = GetSetting(My.Application.Info.Title, "Defaults", "Rod1Code", "")
        Dim Rod1Serial As String = GetSetting(My.Application.Info.Title, "Defaults", "Rod1Serial", "")
        Dim Rod1Const As String = GetSetting(My.Application.Info.Title, "Defaults", "Rod1Const", "0")
        Dim Rod2Code As String = GetSetting(My.Application.Info.Title, "Defaults", "Rod2Code", "")
        Dim Rod2Serial As String = GetSetting(My.Application.Info.Title, "Defaults", "Rod2Serial", "")
        Dim Rod2Const As String = GetSetting(My.Application.Info.Title, "Defaults", "Rod2Const", "0")
        Dim RodUnits As String = GetSetting(My.Application.Info.Title, "Defaults", "RodUnits", "CM")
        Dim TempScale As String = GetSetting(My.Application.Info.Title, "Defaults", "TempScale", "C")
        Dim TimeZone As String = GetSetting(My.Application.Info.Title, "Defaults", "TimeZone", "")
        Dim UpperProbeHt As String = GetSetting(My.Application.Info.Title, "Defaults", "UpperProbeHt", "1.3")
        Dim VOrder As String = gblVOrder, VClass As String = gblVClass
        Dim Observer As String = GetSetting(My.Application.Info.Title, "Defaults", "Observer", "")
        On Error GoTo ErrHandler
        ' Fields are joined with single spaces at fixed widths. The Mid offsets below assume each
        ' field fills exactly its width, e.g. "I" at 1, code at 3–5, serial at 7–14, stadia factor
        ' at 16–18, and so on up to VClass at 76.
        strRec = "I" & " " & Fmt3(InstCode, 3) & " " & Fmt3(InstSerial, 8) & " " & Fmt3(InstStadiaFactor, 3)
        strRec = strRec & " " & Fmt3(InstStadiaCode, 1) & " " & Fmt3(Rod1Code, 3) & " " & Fmt3(Rod1Serial, 8)
        strRec = strRec & " " & Fmt3(Rod1Const, 6) & " " & Fmt3(Rod2Code, 3) & " " & Fmt3(Rod2Serial, 8)
        strRec = strRec & " " & Fmt3(Rod2Const, 6) & " " & Fmt3(RodUnits, 2) & " " & Fmt3(UpperProbeHt, 4)
        strRec = strRec & " " & Fmt3(TempScale, 1) & " " & Fmt3(TimeZone, 1) & " " & Fmt3(VOrder, 1)
        strRec = strRec & " " & Fmt3(VClass, 1)
        ' The editor may change any field; the edited line, not strRec, is what gets saved and
        ' read back.
        Call frmlvlEditor.SetUpForm(strRec, 1)
        frmlvlEditor.ShowDialog()
        'add to file
        If frmlvlEditor.Tag <> "" And frmlvlEditor.Tag <> "Canceled" Then
            C = FreeFile()
            FileOpen(C, strRiverLVL, OpenMode.Append)
            PrintLine(C, frmlvlEditor.Tag)
            FileClose()
            txtComp.Text = txtComp.Text & frmlvlEditor.Tag & vbCrLf
            ' Writes the edited values back as the next defaults by reading fixed columns. For
            ' example, Rod2Const at 55–60 follows Rod2Serial at 46–53 plus one space. The probe
            ' height at 65–68 is not among the values stored back.
            SaveSetting(My.Application.Info.Title, "Defaults", "InstCode", Mid(frmlvlEditor.Tag, 3, 3))
            SaveSetting(My.Application.Info.Title, "Defaults", "InstSerial", Mid(frmlvlEditor.Tag, 7, 8))
            SaveSetting(My.Application.Info.Title, "Defaults", "InstStadiaFactor", Mid(frmlvlEditor.Tag, 16, 3))
            SaveSetting(My.Application.Info.Title, "Defaults", "InstStadiaCode", Mid(frmlvlEditor.Tag, 20, 1))
            SaveSetting(My.Application.Info.Title, "Defaults", "Rod1Code", Mid(frmlvlEditor.Tag, 22, 3))
            SaveSetting(My.Application.Info.Title, "Defaults", "Rod1Serial", Mid(frmlvlEditor.Tag, 26, 8))
            SaveSetting(My.Application.Info.Title, "Defaults", "Rod1Const", Mid(frmlvlEditor.Tag, 35, 6))
            SaveSetting(My.Application.Info.Title, "Defaults", "Rod2Code", Mid(frmlvlEditor.Tag, 42, 3))
            SaveSetting(My.Application.Info.Title, "Defaults", "Rod2Serial", Mid(frmlvlEditor.Tag, 46, 8))
            SaveSetting(My.Application.Info.Title, "Defaults", "Rod2Const", Mid(frmlvlEditor.Tag, 55, 6))
            SaveSetting(My.Application.Info.Title, "Defaults", "RodUnits", Mid(frmlvlEditor.Tag, 62, 2))
            SaveSetting(My.Application.Info.Title, "Defaults", "TempScale", Mid(frmlvlEditor.Tag, 70, 1))
            SaveSetting(My.Application.Info.Title, "Defaults", "TimeZone", Mid(frmlvlEditor.Tag, 72, 1))
            ' Order and class go to the shared globals instead of the saved settings, so they last
            ' only while the program runs.
            gblVOrder = Mid(frmlvlEditor.Tag, 74, 1)
            gblVClass = Mid(frmlvlEditor.Tag, 76, 1)
            btnCollimation.Enabled = True
        End If
        Exit Sub
ErrHandler:
        FileClose()
        MsgBox(Err.Description, , "Create river crossing")
        SaveErrorInfo(Err.Description, "", Me.Name, "btnLevelInst.Click")
    End Sub

    Private Sub btnCollimation_Click(sender As Object, e As EventArgs) Handles btnCollimation.Click
        Dim strRec As String = "", C As Integer
        Dim InstCode As String = GetSetting(My.Application.Info.Title, "Defaults", "InstCode", "")
        Dim InstSerial As String = GetSetting(My.Application.Info.Title, "Defaults", "InstSerial", "")
        On Error GoTo ErrHandler
        ' The collimation record carries the saved instrument code and serial, then the current
        ' time as HHmm and the date as yyMMdd.
        strRec = "C" & " " & Fmt3(InstCode, 3) & " " & Fmt3(InstSerial, 8)
        strRec = strRec & " " & Format(Now, "HHmm")
        strRec = strRec & " " & Format(Now, "yyMMdd")
        Call frmlvlEditor.SetUpForm(strRec, 1)
        frmlvlEditor.ShowDialog()
        If frmlvlEditor.Tag <> "" And frmlvlEditor.Tag <> "Canceled" Then
            C = FreeFile()
            FileOpen(C, strRiverLVL, OpenMode.Append)
            PrintLine(C, frmlvlEditor.Tag)
            FileClose()
            txtComp.Text = txtComp.Text & frmlvlEditor.Tag & vbCrLf
        End If
        Exit Sub
ErrHandler:
        FileClose()
        MsgBox(Err.Description, , "Collimation")
        SaveErrorInfo(Err.Description, "", Me.Name, "btnCollimation.Click")
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        ' Closing raises FormClosing, which saves the layout and brings frmMain back.
        Me.Close()
    End Sub

    Private Sub frmRiver_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Call SaveFormLocationSize(Me)
        ' Escape and btnExit end up here too, because both call Close.
        frmMain.Show()
    End Sub


    Private Sub frmRiver_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call LoadFormLocationSize(Me)
        ' Every step button starts disabled, so a file has to be created or opened from the menu
        ' first.
        btnCollimation.Enabled = False
        btnEndXing.Enabled = False
        btnLevelInst.Enabled = False
        btnStart.Enabled = False
        btnTheo.Enabled = False
        btnZenith.Enabled = False
    End Sub

    Private Sub mnuOpenLvl_Click(sender As Object, e As EventArgs) Handles mnuOpenLvl.Click
        Dim iFN As Integer, contents() As String, strEqRec As String = ""
        Dim iCount As Integer
        Dim bbkDir As String = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "c:\")
        Dim strDate As String = VB.Format(Today, "yyMMdd")
        Dim ec As String = ""
        If My.Computer.FileSystem.DirectoryExists(bbkDir) Then OFD1.InitialDirectory = bbkDir Else OFD1.InitialDirectory = "c:\"
        With OFD1
            .Filter = "(*.lvl)|*.lvl"
            ' Suggests today's yyMMdd as the file name, without running or side.
            .FileName = strDate & ".lvl"
            .Title = "Open .lvl File"
            .DefaultExt = "lvl"
            If .ShowDialog = DialogResult.Cancel Then Exit Sub
        End With
        'get contents of file
        strRiverLVL = LCase(OFD1.FileName)
        iFN = FreeFile()
        FileOpen(iFN, strRiverLVL, OpenMode.Input)
        ' The whole file is read into txtComp at once (LOF gives its length), then split into
        ' records on CRLF. A trailing line break leaves a last empty element, which matches no
        ' case below.
        txtComp.Text = InputString(iFN, LOF(iFN))
        contents = Split(txtComp.Text, vbCrLf)
        FileClose()
        ' The side comes from the file name. Names built by mnuNewLvl end in the side letter, so
        ' "...-2a.lvl" gives A, and any other ending gives B.
        If Microsoft.VisualBasic.Right(strRiverLVL, 5) = "a.lvl" Then
            strNearSide = "A"
        Else
            strNearSide = "B"
        End If
        Me.Text = strRiverLVL
        ' Each record type found enables the button for the step after it. Enabling never
        ' reverses, so the order of records in the file does not matter. mnuOpenLvl never enables
        ' Start, so a start record cannot be added to an opened file.
        For iCount = LBound(contents) To UBound(contents)
            Select Case Microsoft.VisualBasic.Left(contents(iCount), 1)
                Case "I"
                    btnCollimation.Enabled = True
                Case "R"
                    btnLevelInst.Enabled = True
                Case "C"
                    btnTheo.Enabled = True
                Case "T"
                    ' Columns 5–7 of a T record hold the equipment number. GetEquipData returns
                    ' that equipment's record, and make and model are read from its columns 4–11
                    ' and 22–29.
                    strJSI = Microsoft.VisualBasic.Mid(contents(iCount), 5, 3)
                    Call GetEquipData(Val(strJSI), strEqRec, ec)
                    strInstMake = Trim(Microsoft.VisualBasic.Mid(strEqRec, 4, 8))
                    strInstModel = Trim(Microsoft.VisualBasic.Mid(strEqRec, 22, 8))
                    ' Target separations are taken only when columns 56–62 are not blank, so a
                    ' later T record without them keeps the values from an earlier one.
                    If Trim(Microsoft.VisualBasic.Mid(contents(iCount), 56, 7)) <> "" Then
                        strATargSep = Microsoft.VisualBasic.Mid(contents(iCount), 56, 7)
                        strBTargSep = Microsoft.VisualBasic.Mid(contents(iCount), 64, 7)
                    End If
                    btnZenith.Enabled = True
                Case "X" 'do nothing
                Case "Z"
                    ' Columns 16–17 hold the set number; Val turns "01" into 1. After a first-set
                    ' backsight, frmZenith is moved on to set "02". Other sets change nothing.
                    Select Case Val(Microsoft.VisualBasic.Mid(contents(iCount), 16, 2))
                        Case 1
                            If Microsoft.VisualBasic.Mid(contents(iCount), 5, 2) = "BS" Then
                                frmZenith.cboBSFS.Text = "BS"
                                frmZenith.txtSetNum.Text = "02"
                            Else
                                'FS
                            End If
                        Case 2, 3, 4
                    End Select
                    btnEndXing.Enabled = True
            End Select
        Next
    End Sub

    Private Sub btnTheoTarget_Click(sender As Object, e As EventArgs) Handles btnTheo.Click
        Dim TS As String = ""
        Dim hFC As Integer

        On Error GoTo ErrHandler
        ' Seeds the theodolite/target record with the side in upper case, since a new file stores
        ' it lowercased until the zenith setup.
        TS = "T " & UCase(strNearSide)
        Call frmlvlEditor.SetUpForm(TS, 1)
        frmlvlEditor.ShowDialog()
        If frmlvlEditor.Tag <> "" And frmlvlEditor.Tag <> "Canceled" Then
            hFC = FreeFile()
            FileOpen(hFC, strRiverLVL, OpenMode.Append)
            PrintLine(hFC, frmlvlEditor.Tag)
            FileClose()
            btnZenith.Enabled = True
            ' The echo is trimmed, but the file receives the Tag untrimmed.
            txtComp.Text = txtComp.Text & Trim(frmlvlEditor.Tag) & vbCrLf
        End If
        Exit Sub

ErrHandler:
        FileClose()
        MsgBox(Err.Description, , "Theodolite/Target")
        SaveErrorInfo(Err.Description, "", Me.Name, "btnTheo.Click")
        ' Zenith is enabled even after a failure, so the crossing can go on.
        btnZenith.Enabled = True
    End Sub

    Private Sub btnZenith_Click(sender As Object, e As EventArgs) Handles btnZenith.Click
        ' frmZenith receives the session text so far and the occupied side.
        frmZenith.txtComp.Text = txtComp.Text
        frmZenith.txtOccSide.Text = strNearSide
        frmZenith.Show()
        ' Hiding, not closing, keeps this form's state and does not raise FormClosing, so frmMain
        ' stays hidden.
        Me.Hide()
        btnEndXing.Enabled = True
    End Sub

    Private Sub btnEndXing_Click(sender As Object, e As EventArgs) Handles btnEndXing.Click
        Dim hFC As Integer
        On Error GoTo ErrHandler

        Call frmlvlEditor.SetUpForm("X", 1)
        frmlvlEditor.ShowDialog()
        If frmlvlEditor.Tag <> "" And frmlvlEditor.Tag <> "Canceled" Then
            hFC = FreeFile()
            FileOpen(hFC, strRiverLVL, OpenMode.Append)
            PrintLine(hFC, frmlvlEditor.Tag)
            FileClose()
            txtComp.Text = txtComp.Text & frmlvlEditor.Tag & vbCrLf
        End If
        Exit Sub
ErrHandler:
        FileClose()
        MsgBox(Err.Description, , "End River Crossing")
        SaveErrorInfo(Err.Description, "", Me.Name, "btnEndXing.Click")
    End Sub


    Private Sub btnDelLastLine_Click(sender As Object, e As EventArgs) Handles btnDelLastLine.Click
        Dim allLines() As String
        Dim ec As String = "", strFileType As String = ""
        On Error GoTo ErrHandler
        ReDim allLines(0)
        ' FTA loads the file into allLines and reports a failure through ec instead of raising an
        ' error, hence the explicit jump.
        FTA(strRiverLVL, allLines, strFileType, ec, False)
        If ec = "" Then
        Else
            GoTo ErrHandler
        End If
        ' Needs at least three elements (UBound 2). Dropping the top two removes the last record
        ' and what follows it; with UBound 4, elements 0–2 remain.
        If UBound(allLines) < 2 Then Exit Sub
        ReDim Preserve allLines(UBound(allLines) - 2)
        ' txtComp is rebuilt from the kept lines with a closing CRLF, so later appends carry on to
        ' match.
        txtComp.Text = Join(allLines, vbCrLf) & vbCrLf
        ' ATF writes the shortened lines back over the same file.
        ATF(strRiverLVL, allLines, strFileType, ec, 0)
        If ec <> "" Then GoTo ErrHandler
        Exit Sub
ErrHandler:
        ' When reached through ec, Err.Description may be empty, so ec is shown as well.
        MsgBox(Err.Description & vbCrLf & ec, vbExclamation)
        SaveErrorInfo(Err.Description, ec, Me.Name, "btnDelLastLine.Click")
    End Sub

    Private Sub btnNote_Click(sender As Object, e As EventArgs) Handles btnNote.Click
        Dim C As Integer
        On Error GoTo ErrHandler

        ' A note record starts with "N" and is appended like any other step, at any point in the
        ' session.
        Call frmlvlEditor.SetUpForm("N", 1)
        frmlvlEditor.ShowDialog()
        If frmlvlEditor.Tag <> "" And frmlvlEditor.Tag <> "Canceled" Then
            C = FreeFile()
            FileOpen(C, strRiverLVL, OpenMode.Append)
            PrintLine(C, frmlvlEditor.Tag)
            FileClose()
            txtComp.Text = txtComp.Text & frmlvlEditor.Tag & vbCrLf
        End If
        Exit Sub
ErrHandler:
        FileClose()
        MsgBox(Err.Description, , "Note")
        SaveErrorInfo(Err.Description, "", Me.Name, "btnNote.Click")
    End Sub

    Private Sub frmRiver_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape closes the form through btnExit, which returns to frmMain.
            btnExit.PerformClick()
        ElseIf e.KeyCode = Keys.N And e.Control Then
            MsgBox(GetUserName())
        ElseIf e.KeyCode = Keys.F1 Then
            ' F1 opens the RiverCrossing topic in the help file next to the program.
            Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Melvolio.chm", HelpNavigator.Topic, "RiverCrossing.htm")
        End If
    End Sub
End Class
