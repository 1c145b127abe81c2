' Menu handlers on the main form turn a chosen raw leveling file into a .lvl file and then offer
' follow-up steps. InsertLine builds one record for the file open in the editor and inserts it,
' and RecentFileClick opens an entry from the recent-files menu. Both translate handlers follow
' the same order: take the start folder from the saved "BbkDirectory" setting, pick the input with
' OFD1, and derive the .lvl and error-file names from its base name. They then confirm any
' overwrite, require the defaults dialog to be accepted, run the converter and save the defaults.
' After that they offer temperature prediction and a check of the result, showing the error file
' and the editor when problems are found. The form-level ErrFile set by each translate handler is
' the file later shown by ViewFile.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Configuration.ConfigurationSettings
Imports System.Management
Imports Microsoft.VisualBasic
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Translate "
    ''' <summary>
    ''' Picks the converter by searching the file's whole text: any text containing
    ''' "&lt;DLMeasurement&gt;" goes to TopconXMLTolvl. Failing that, text containing "Leica" goes
    ''' to LeicaXMLTolvl, and anything else is reported as unrecognized.
    ''' </summary>
    Private Sub mnuTransXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTransXML.Click

        ' This value is only stored under the "RawFileType" setting; the open dialog uses its own
        ' filter.
        Const RawFileType = ".xml"

        ' Holds MsgBox results (vbYes/vbNo), not line numbers.
        Dim LineNum As Int16
        Dim ErrMsg As String = ""
        Dim LvlFileName As String = ""
        Dim Response As String = ""
        Dim Caption As String = ""
        Dim RawInFN As String = ""
        Dim RawOutPath As String = ""
        Dim InFileBase As String = ""
        Dim ErrCnt As Short
        Dim WrnCnt As Short
        Dim PZD As String = ""
        Dim strXMLText As String = ""
        Dim TempLevFN As String = ""
        Dim RawXMLFileName As String = ""

        ' Runtime errors jump to MessyError, and the code also jumps there itself whenever ErrMsg
        ' has been set.
        On Error GoTo MessyError

        ' Falls back to c:\ when the saved folder is empty or no longer exists.
        PZD = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "")
        If My.Computer.FileSystem.DirectoryExists(PZD) Then
            OFD1.InitialDirectory = PZD
            SFD1.InitialDirectory = PZD
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If

        With OFD1
            .FileName = ""
            .Filter = "(*.xml)|*.xml"
            .Title = "Open xml File"
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        End With

        RawXMLFileName = OFD1.FileName
        RawInFN = RawFileType
        RawOutPath = System.IO.Path.GetDirectoryName(RawXMLFileName) & "\"

        SaveSetting(My.Application.Info.Title, "Settings", "RawFileType", RawInFN)

        ' Output files sit beside the input under its base name, e.g. a base of X gives X.lvl and
        ' the error file X_xml.err.
        InFileBase = GetBaseFName(RawXMLFileName)

        ErrFile = InFileBase & "_xml.err"
        LvlFileName = InFileBase & ".lvl"

        ' DefaultButton2 makes No the default answer, so pressing Enter keeps the existing file. A
        ' Yes sends the old file to the recycle bin, not a permanent delete.
        If My.Computer.FileSystem.FileExists(LvlFileName) Then
            Response = "LVL FILE EXISTS." & vbNewLine & "DO YOU WANT TO OVERWRITE IT?"
            LineNum = MsgBox(Response, vbQuestion + vbYesNo + MsgBoxStyle.DefaultButton2)
            If LineNum = vbNo Then Exit Sub
            FileIO.FileSystem.DeleteFile(LvlFileName, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        End If

        ' The defaults dialog signals cancel by leaving its Tag empty; no file is written in that
        ' case.
        dlglvldefaults.ShowDialog()
        If dlglvldefaults.Tag = "" Then
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor
        Refresh()


        ' FTS loads the whole file into strXMLText. Because the "<DLMeasurement>" test comes
        ' first, a file containing both marker strings is handled by TopconXMLTolvl.
        FTS(RawXMLFileName, strXMLText, ErrMsg)
        If InStr(1, strXMLText, "<DLMeasurement>") > 0 Then

            TopconXMLTolvl(RawXMLFileName, LvlFileName, ErrFile, ErrMsg)

        ElseIf InStr(1, strXMLText, "Leica") > 0 Then
            ' The thermistor file is optional. When the user answers No, TempLevFN stays empty and
            ' is passed to LeicaXMLTolvl as an empty string.
            Response = "Do you have a thermistor file?"
            LineNum = MsgBox(Response, vbYesNo, "Translate xml File")
            If LineNum = vbYes Then
                With OFD1
                    .FileName = ""
                    .Filter = "(*.txt)|*.txt"
                    .Title = "Open Thermistor File"
                    .ShowDialog()
                End With
                TempLevFN = OFD1.FileName
            End If
            LeicaXMLTolvl(RawXMLFileName, TempLevFN, LvlFileName, ErrFile, ErrMsg)
        Else
            ErrMsg = "Unrecognized xml file format."
        End If

        ' Any converter message, or the unrecognized-format message, goes to the handler. In that
        ' case the defaults are not saved, and Err.Description is empty unless a runtime error
        ' also occurred.
        If ErrMsg <> "" Then
            GoTo MessyError
        End If

        ' Defaults are persisted only after a conversion that reported no message.
        dlglvldefaults.SaveDefaults()

        Cursor.Current = Cursors.Default

        If ErrMsg <> "" Then
            MsgBox(ErrMsg, vbOKOnly, "Translate XML File")
        Else
            LineNum = MsgBox(".lvl file created." & vbNewLine & "Would you like to predict temperatures?", vbYesNo)
            If LineNum = vbYes Then
                ' PredictTemps writes a count into ErrCnt; ChkLvlFile below overwrites it with the
                ' error count.
                PredictTemps(LvlFileName, ErrCnt, ErrMsg)
                If ErrMsg <> "" Then
                    MsgBox(ErrMsg)
                End If
            End If

            LineNum = MsgBox("Would you like to check the .lvl file now?", vbYesNo)
            If LineNum = vbYes Then
                ' Uses the global order and class values and returns error and warning counts
                ' through ErrCnt and WrnCnt. FileClose with no arguments closes every file opened
                ' with FileOpen, so a failed check leaves no handle open.
                ChkLvlFile(LvlFileName, gblVOrder, gblVClass, ErrCnt, WrnCnt, ErrMsg)
                If ErrMsg <> "" Then
                    MsgBox(ErrMsg, vbOKOnly, "Check Lvl File")
                    FileClose()
                    Exit Sub
                End If

                ' Either count above zero opens the error file in the viewer and offers to edit
                ' the .lvl file.
                If (ErrCnt > 0) Or (WrnCnt > 0) Then
                    MsgBox(Str(ErrCnt) & " Errors found." & vbNewLine & Str(WrnCnt) & " Warnings found.", , "Check lvl File")
                    ViewFile(ErrFile, True, 1, "Errors and Warnings", "P", False, False, False)
                    LineNum = MsgBox("Edit the .lvl file?", vbYesNo, "Check .lvl file")
                    If LineNum = vbYes Then EditLvlFile(LvlFileName)
                Else
                    MsgBox("No errors found in .lvl file.", , "Check .lvl file")
                End If
            End If
        End If

        Exit Sub

' Restores the normal cursor, shows both the runtime description and ErrMsg, and logs them with
' the form name and handler name through SaveErrorInfo.
MessyError:
        FileClose()
        Cursor.Current = Cursors.Default
        MsgBox(Err.Description & vbNewLine & ErrMsg, vbExclamation, "Translate Leica XML File")
        Call SaveErrorInfo(Err.Description, ErrMsg, Name, "mnuTransXML.Click")

    End Sub

    ''' <summary>
    ''' Uses the same flow as the XML handler for .dat/.raw files, with one extra step. When
    ''' ZeissToLvl reports no automatic temperature data (HasATF False), the user may merge a
    ''' temperature file into the new .lvl. Prediction is offered only if temperatures are still
    ''' absent.
    ''' </summary>
    Private Sub mnuTransZeiss_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTransZeiss.Click

        Dim BBKfileName As String = ""
        Dim LvlFileName As String = ""
        Dim InFileBase As String = ""
        Dim Response As String = ""
        Dim ThermFileName As String = ""
        ' BBKLineNum and JobLineNum end up holding the warning and error counts from ChkLvlFile,
        ' while ErrCnt holds MsgBox answers.
        Dim BBKLineNum As Short
        Dim JobLineNum As Short
        Dim ErrCnt As Short
        Dim TempFileName As String = ""
        Dim HasATF As Boolean
        Dim ZipFn() As String
        Dim ThermFile() As String
        Dim strFileType As String = ""
        Dim PZD As String = ""
        Dim ParseErrMsg As String = ""

        ' Both arrays start with one element before FTA fills them.
        ReDim ZipFn(0)
        ReDim ThermFile(0)

        On Error GoTo MessyError

        PZD = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "")
        If My.Computer.FileSystem.DirectoryExists(PZD) Then
            OFD1.InitialDirectory = PZD
            SFD1.InitialDirectory = PZD
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If


        With OFD1
            .FileName = ""
            .Filter = "(*.dat;*.raw)|*.dat;*.raw"
            .Title = "Open Raw Zeiss Level File"
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        End With
        TempFileName = OFD1.FileName
        BBKfileName = System.IO.Path.GetDirectoryName(TempFileName) & "\"
        ' Makes the input's folder the current directory, so relative paths used later resolve
        ' there.
        My.Computer.FileSystem.CurrentDirectory = BBKfileName

        ' ".dat" is stored even when a .raw file was chosen.
        SaveSetting(My.Application.Info.Title, "Settings", "RawFileType", ".dat")

        InFileBase = GetBaseFName(TempFileName)

        LvlFileName = InFileBase & ".lvl"
        ' Errors for this path go to the base name plus "_raw.err".
        ErrFile = InFileBase & "_raw.err"

        If My.Computer.FileSystem.FileExists(LvlFileName) Then
            Response = "LVL FILE EXISTS." & vbNewLine & "DO YOU WANT TO OVERWRITE IT?"
            ErrCnt = MsgBox(Response, vbQuestion + vbYesNo + MsgBoxStyle.DefaultButton2)
            If ErrCnt = vbNo Then
                Exit Sub
            Else
                FileIO.FileSystem.DeleteFile(LvlFileName, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
            End If
        End If


        dlglvldefaults.ShowDialog()

        If dlglvldefaults.Tag = "" Then
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor
        ZeissToLvl(TempFileName, LvlFileName, ErrFile, HasATF, ParseErrMsg)
        dlglvldefaults.SaveDefaults()
        Cursor.Current = Cursors.Default

        If ParseErrMsg <> "" Then
            MsgBox(ParseErrMsg)
        Else
            If HasATF = False Then
                ErrCnt = MsgBox(".lvl file created." & vbNewLine & "Do you have an automatic temperature file?", vbYesNo)
                If ErrCnt = vbYes Then
                    With OFD1
                        .FileName = ""
                        .Filter = "Text files (*.txt)|*.txt|Comma-separated value files (*.csv)|*.csv"
                        .Title = "Open Temperature File"
                        ' Cancelling here leaves the handler with the .lvl already written and the
                        ' defaults already saved.
                        If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
                    End With
                    ThermFileName = OFD1.FileName
                    ' Reads the temperature file and then the new .lvl into arrays. strFileType is
                    ' overwritten by the second call, so ATF receives the type reported for the
                    ' .lvl. LoadAutoTemps merges the temperatures into ZipFn, and ATF writes the
                    ' array back to the .lvl.
                    FTA(ThermFileName, ThermFile, strFileType, ParseErrMsg, False)
                    If ParseErrMsg <> "" Then
                        GoTo MessyError
                    End If
                    FTA(LvlFileName, ZipFn, strFileType, ParseErrMsg, False)
                    If ParseErrMsg <> "" Then
                        GoTo MessyError
                    End If
                    LoadAutoTemps(ZipFn, ThermFile, ParseErrMsg)
                    If ParseErrMsg <> "" Then
                        GoTo MessyError
                    End If
                    ATF(LvlFileName, ZipFn, strFileType, ParseErrMsg, 0)
                    If ParseErrMsg <> "" Then
                        GoTo MessyError
                    End If
                    ' Marks temperatures as present so the prediction prompt below is skipped.
                    HasATF = True
                End If
            End If

            If HasATF = False Then
                ErrCnt = MsgBox(".lvl file created." & vbNewLine & "Would you like to predict temperatures?", vbYesNo)
                If ErrCnt = vbYes Then
                    ' JobLineNum receives PredictTemps' count here and is overwritten by
                    ' ChkLvlFile if the check is run.
                    PredictTemps(LvlFileName, JobLineNum, ParseErrMsg)
                    If ParseErrMsg <> "" Then
                        MsgBox(ParseErrMsg)
                    End If
                End If
            End If

            ErrCnt = MsgBox("Would you like to check it now?", vbYesNo)
            If ErrCnt = vbYes Then
                ChkLvlFile(LvlFileName, gblVOrder, gblVClass, JobLineNum, BBKLineNum, ParseErrMsg)
                If ParseErrMsg <> "" Then
                    MsgBox(ParseErrMsg, vbOKOnly, "Check Lvl File")
                    FileClose()
                    Exit Sub
                End If

                If (JobLineNum > 0) Or (BBKLineNum > 0) Then
                    MsgBox(Str(JobLineNum) & " Errors found." & vbNewLine & Str(BBKLineNum) & " Warnings found.", , "Check lvl File")
                    ViewFile(ErrFile, True, 1, "Errors and Warnings", "P", False, False, False)
                    ErrCnt = MsgBox("Edit the .lvl file?", vbYesNo, "Check .lvl file")
                    If ErrCnt = vbYes Then EditLvlFile(LvlFileName)
                Else
                    MsgBox("No errors found in .lvl file.", , "Check .lvl file")
                End If
            End If
        End If

        Exit Sub

MessyError:
        ' Closes all FileOpen handles, including any left open by FTA, ATF or the converter,
        ' before reporting.
        FileClose()
        Cursor.Current = Cursors.Default
        MsgBox(ParseErrMsg & Err.Description, vbOKOnly, "Translate Trimble File")
        Call SaveErrorInfo(Err.Description, ParseErrMsg, Name, "mnuTransZeiss.Click")

    End Sub

    ''' <summary>
    ''' Shows the time-zone form modelessly, so the main form stays usable.
    ''' </summary>
    Private Sub mnuTZCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTZCalc.Click

        frmTimeZoneInfo.Show()

    End Sub

#End Region


    ''' <summary>
    ''' Builds one record (from the clipboard or a type-specific template), lets the matching editor
    ''' dialog complete it, and inserts it into frmEdit. An empty editor Tag means cancel, and the
    ''' record is then discarded.
    ''' </summary>
    Public Sub InsertLine()

        Dim NewLineType As String = ""
        Dim NextChar As Integer
        Dim ClipText As String = ""
        Dim ans As Integer
        Dim LineNum As Integer

        ' The editor file's extension picks the path, e.g. "job.LVL" gives "lvl".
        NewLineType = LCase(Strings.Right(frmEdit.EditFileName, 3))

        ans = MsgBox("Insert from the clipboard?", vbYesNo, "Insert")
        If ans = vbYes Then
            ClipText = Clipboard.GetText()
        Else
            'Not clipboard, we have to deal with differences between types of files
            If frmEdit.EditFileName = SupportFilePath & "rods.dat" Then
                ClipText = "000000*22*"
            ElseIf frmEdit.EditFileName = SupportFilePath & "inst.dat" Then
                ClipText = "000000*20*"
            ElseIf LCase(Strings.Right(frmEdit.EditFileName, 6)) = "ri.txt" Then
                ClipText = ""
            ElseIf NewLineType = "z88" Or NewLineType = "rst" Or NewLineType = "hgz" Then
                ' These types wrap the typed record type in the star-delimited prefix, e.g. "ab"
                ' becomes "000000*AB*".
                ClipText = "000000*" & UCase(InputBox("Enter Record Type:", "Insert Record")) & "*"
            ElseIf NewLineType = "lvl" Or NewLineType = "bok" Then
                ClipText = UCase(InputBox("Enter Record Type:", "Insert Record"))
                ' A space follows the type, so "i" becomes "I ", the form the record-type checks
                ' below expect.
                ClipText = Replace(ClipText, vbNewLine, "") & " "
            End If
        End If
        ' Line breaks are stripped from every source, including multi-line clipboard text.
        ClipText = Replace(ClipText, vbNewLine, "")

        If (NewLineType = "hgz") Or (NewLineType = "dat" Or NewLineType = "rst") Then
            frmBBKEditor.SetUpForm(ClipText)
            frmBBKEditor.ShowDialog()
            If frmBBKEditor.Tag <> "" Then
                ClipText = frmBBKEditor.Tag & vbNewLine
            Else
                ClipText = ""
            End If

        ElseIf NewLineType = "lvl" Or NewLineType = "bok" Then
            ' Nothing to insert, so the routine leaves without changes.
            If frmlvlEditor.Tag = "" And ClipText = "" Then
                Exit Sub
            End If
            ' A .lvl/.bok record must have a space as its second character, e.g. "I " or "C 123"
            ' pass while "IX" fails.
            If Mid(ClipText, 2, 1) <> " " Then
                MsgBox("Invalid clipboard data", , "Edit")
                Exit Sub
            End If


            ' The new line's number comes from columns 93–97 of the selected text when present.
            ' Otherwise Val reads the status-bar text from its seventh character, e.g. "Line: 45"
            ' yields 45.
            If Trim(Strings.Mid(frmEdit.txtEdit.SelectedText, 93, 5)) <> "" Then
                NextChar = Val(Strings.Mid(frmEdit.txtEdit.SelectedText, 93, 5))
            Else
                NextChar = Val(Strings.Mid(frmEdit.sb.Items(0).Text, 7))
            End If

            ' A bare "I " or "C " is expanded from the current defaults dialog fields, with Fmt3
            ' padding each value to its fixed column width. The Space(19) and Space(6) gaps keep
            ' the later fields in their columns.
            If ClipText = "I " Then
                ClipText = "I " & Fmt3(dlglvldefaults.txtInstCode.Text, 3) & " " & Fmt3(dlglvldefaults.txtInstSerial.Text, 8) _
                    & " " & Fmt3(dlglvldefaults.txtStadiaF.Text, 3) & " " & _
                    Fmt3(dlglvldefaults.cboStadiaCode.Text, 1) & " " & _
                    Fmt3(dlglvldefaults.txtRod1Code.Text, 3) & " " & _
                    Fmt3(dlglvldefaults.txtRod1Serial.Text, 8) & " " & _
                    Fmt3(dlglvldefaults.txtRod1Const.Text, 6) & " " & _
                    Fmt3(dlglvldefaults.txtRod2Code.Text, 3) & " " & _
                    Fmt3(dlglvldefaults.txtRod2Serial.Text, 8) & " " & _
                    Fmt3(dlglvldefaults.txtRod2Const.Text, 6) & " " & _
                    Fmt3(dlglvldefaults.cboUnits.Text, 2) & " " & _
                    Fmt((dlglvldefaults.txtUProbeHt.Text), "0.00") & " " & Fmt3(dlglvldefaults.cboTempScale.Text, 1) & " " & _
                    Fmt3(dlglvldefaults.cboTimeZone.Text, 1) & " " & Fmt3(dlglvldefaults.txtOrder.Text, 1) & " " & Fmt3(dlglvldefaults.txtClass.Text, 1)

            ElseIf ClipText = "C " Then
                ClipText = "C " & Fmt3(dlglvldefaults.txtInstCode.Text, 3) & " " & Fmt3(dlglvldefaults.txtInstSerial.Text, 8) _
                 & " " & Strings.Space(19) & Fmt3(dlglvldefaults.cboColApp.Text, 1) & " " & Strings.Space(6) & Fmt3(dlglvldefaults.cboTempScale.Text, 1)

            End If
            frmlvlEditor.SetUpForm(ClipText, NextChar)
            frmlvlEditor.ShowDialog()
            If frmlvlEditor.Tag <> "" Then
                ClipText = frmlvlEditor.Tag & vbNewLine
            Else
                ClipText = ""
            End If

        ElseIf NewLineType = "txt" Then
            ' For ri.txt, the chosen record type gets a comma template with that type's field
            ' count; an unknown type aborts the insert.
            If LCase(Strings.Right(frmEdit.EditFileName, 6)) = "ri.txt" Then
                If ClipText = "" Then

                    dlgRIRecType.ShowDialog()
                    If dlgRIRecType.Tag = "" Then
                        Exit Sub
                    End If

                    ClipText = UCase(dlgRIRecType.Tag)
                    Select Case ClipText
                        Case "II"
                            ClipText = "II,,,,,,,"
                        Case "RI"
                            ClipText = "RI,,,,,,"
                        Case "RC"
                            ClipText = "RC,,,,,,,,,,,,,,,,"
                        Case "RO"
                            ClipText = "RO,,,,,,,,,,,,,,,,,,,,"
                        Case "TX"
                            ClipText = "TX,,,"
                        Case Else
                            Exit Sub
                    End Select

                End If
                frmRIEdit.SetUpForm(ClipText)
                frmRIEdit.ShowDialog()
                ' "Canceled" is treated the same as an empty Tag.
                If frmRIEdit.Tag <> "" And frmRIEdit.Tag <> "Canceled" Then
                    ClipText = frmRIEdit.Tag & vbNewLine
                Else
                    ClipText = ""
                End If
            End If
        End If

        ' With a selection, the record goes before it and the caret returns to the old start. For
        ' .lvl/.bok files RenumLines then renumbers the lines. With no selection, the text is
        ' appended to the end.
        If frmEdit.txtEdit.SelectedText.Length > 0 And ClipText <> "" Then
            LineNum = frmEdit.txtEdit.SelectionStart
            frmEdit.txtEdit.SelectedText = ClipText & frmEdit.txtEdit.SelectedText
            If LCase(Strings.Right(frmEdit.EditFileName, 3)) = "lvl" Or LCase(Strings.Right(frmEdit.EditFileName, 3)) = "bok" Then RenumLines()
            frmEdit.txtEdit.SelectionStart = LineNum
            frmEdit.ChangesNotSaved = True
        Else
            frmEdit.txtEdit.Text = frmEdit.txtEdit.Text & ClipText
        End If

    End Sub

    ''' <summary>
    ''' Menu text may be "path | zone". With the bar at position p, Left(p-2) and Mid(p+2) drop the
    ''' surrounding spaces, e.g. "C:\a.lvl | 5" gives file "C:\a.lvl" and zone "5".
    ''' </summary>
    Private Sub RecentFileClick(ByVal obj As Object, ByVal e As ToolStripItemClickedEventArgs) _
        Handles mnuRecent.DropDownItemClicked

        Dim DType As String = ""
        Dim Choice As String = e.ClickedItem.ToString()
        Dim DZone As String = ""
        Dim NewFile As String = ""

        ' Errors are ignored and execution continues with the next statement.
        On Error Resume Next

        If InStr(Choice, "|") > 0 Then
            DZone = Mid(Choice, InStr(Choice, "|") + 2)
            NewFile = Strings.Left(Choice, InStr(Choice, "|") - 2)
        Else
            DZone = ""
            NewFile = Choice
        End If
        ' Both menus are closed before any message box or file opening.
        mnuRecent.DropDown.Close()
        mnuFile.DropDown.Close()
        ' This handler does nothing further for the "Clear list" item.
        If Choice = "Clear list" Then
            Return
        End If
        If Not IO.File.Exists(NewFile) Then
            MsgBox("File not found!")
            ' The stale entry is removed using the full menu text, zone suffix included.
            mruMan.RemoveRecentFile(Choice)
            Exit Sub
        End If
        ' OpenFile reports a message through DType, which is shown only when non-empty.
        OpenFile(NewFile, DZone, DType)
        If DType <> "" Then MsgBox(DType)

    End Sub
End Class
