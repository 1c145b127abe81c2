' Menu handlers for frmMain that convert leveling observation files between formats: Reduce5
' (.r5in) and Reduce6 (.r6in) files go to .hgz, and Digiloop files (a single .dgs, or a set of
' .40A/.41B/.41A files) go to .lvl. Each handler follows the same order: pick the input with OFD1,
' derive the output name from GetBaseFName, confirm an overwrite, run the conversion routine, then
' report. Conversion routines report failure through a string argument; a non-empty string is
' shown to the user or routed to the Bad label. The Digiloop handlers then offer to predict
' temperatures and to check the .lvl file. Bad closes all open files, shows the error, and passes
' the details to SaveErrorInfo.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

	Private Sub mnuR5ToHgz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuR5ToHgz.Click
		Dim UnixFmt As Boolean
		Dim T As String
		Dim Path As String
		Dim HgzFile As String
		Dim Response As Short
		Dim R5inFile As String
		Path = ""
		
		' Any runtime error from here on jumps to Bad, which closes all files opened with FileOpen
		' so a failed conversion does not leave handles open.
		On Error GoTo Bad
		
		Path = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "")
		
		' A missing or empty BbkDirectory setting fails DirectoryExists, because the default here
		' is an empty string, so both dialogs fall back to c:\.
		If My.Computer.FileSystem.DirectoryExists(Path) Then
			OFD1.InitialDirectory = Path
			SFD1.InitialDirectory = Path
		Else
			OFD1.InitialDirectory = "c:\"
			SFD1.InitialDirectory = "c:\"
		End If
		
		With OFD1
			.Filter = "r5in|*.r5in"
			.FileName = ""
			.Title = "Open Reduce5 Observation File (r5in)"
			.DefaultExt = "r5in"
			If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
		End With
		R5inFile = OFD1.FileName
		' The output sits beside the input: the base name from GetBaseFName plus ".hgz".
		HgzFile = GetBaseFName(R5inFile) & ".hgz"
		' The overwrite prompt comes before the existence check on the input, so the user can be
		' asked about the output even when the input is later reported missing.
		If My.Computer.FileSystem.FileExists(HgzFile) Then
			Response = MsgBox(HgzFile & vbCrLf & "Exists.  Overwrite?", MsgBoxStyle.YesNo)
			If Response = MsgBoxResult.No Then Exit Sub
		End If
		If Not My.Computer.FileSystem.FileExists(R5inFile) Then
			MsgBox(R5inFile & vbCrLf & " File not found!")
			Exit Sub
		End If
		
		' Yes gives Unix format; the B6 handler asks the opposite question, so the meaning of Yes
		' differs between the two menus.
		Response = MsgBox("Output in Unix Format?", MsgBoxStyle.YesNo)
		If Response = MsgBoxResult.Yes Then
			UnixFmt = True
		Else
			UnixFmt = False
		End If
		
		' T carries R5toHgz's problem text; an empty T after the call is taken as success.
		R5toHgz(R5inFile, HgzFile, UnixFmt, T)
		
		
		If T = "" Then
			MsgBox("Done!")
		Else
			MsgBox(T)
		End If
		Exit Sub
		
Bad: 
		FileClose()
		' The style values are added as numbers and converted back to MsgBoxStyle; T is appended
		' so the conversion's own message is shown with the runtime error text.
		MsgBox(Err.Description & vbCrLf & T, CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Microsoft.VisualBasic.MsgBoxStyle), "Convert R5 to Hgz")
		SaveErrorInfo(Err.Description, T, Me.Name, "mnuR5ToHgz.Click")
		Exit Sub
	End Sub

	 Private Sub mnuRenumber_Click(sender As Object, e As EventArgs) Handles mnuRenumber.Click

        ' Trim makes a whitespace-only name count as unset; BbkObsFile wins when both names are
        ' set, and RstObsFile is used only as the fallback.
        If Trim(BbkObsFile) <> "" Then
            Call Renumber(BbkObsFile)
        ElseIf Trim(RstObsFile) <> "" Then
            Call Renumber(RstObsFile)
        Else
            MsgBox("Obs file not specified.")
            Exit Sub
        End If

        MsgBox("VERTOBS Renumbered!", MsgBoxStyle.OkOnly, My.Application.Info.Title)
    End Sub

    ''' <summary>
    ''' Unlike the other handlers, this one does not set InitialDirectory, so OFD1 opens wherever it
    ''' was last left.
    ''' </summary>
    Private Sub mnuTransB6ToHgz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTransB6ToHgz.Click
		Dim UnixFmt As Boolean
		Dim S As String
		Dim B6in As String
		Dim HgzFile As String
		Dim Response As Short
		
        On Error GoTo Bad
        '
        '  Open Reduce6 input file and convert to REDUCE
        '
		With OFD1
			' The "All Files" entry lets an input with another extension be chosen; the output is
			' still named base name plus ".hgz".
			.Filter = "r6in|*.r6in|All Files|*.*"
			.FileName = ""
			.Title = "Open Reduce6 Observation File (r6in)"
			.DefaultExt = "r6in"
			If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
		End With
		B6in = OFD1.FileName
		HgzFile = GetBaseFName(B6in) & ".hgz"
		If My.Computer.FileSystem.FileExists(HgzFile) Then
			Response = MsgBox(HgzFile & vbCrLf & "Exists.  Overwrite?", MsgBoxStyle.YesNo)
			If Response = MsgBoxResult.No Then Exit Sub
		End If
		
		' Yes means DOS format, so UnixFmt is the inverse of the answer: Yes gives False and No
		' gives True.
		Response = MsgBox("Output in DOS Format?", MsgBoxStyle.YesNo, "Translate B6 to HGZ")
		If Response = MsgBoxResult.Yes Then
			UnixFmt = False
		Else
			UnixFmt = True
		End If
		
		B6ToHgz(B6in, HgzFile, UnixFmt, S)
		
		' A non-empty S reuses the error path even when no runtime error occurred; Err.Description
		' is then empty and the message shows only S.
		If S <> "" Then GoTo Bad
		
		
		MsgBox("Done!")
		Exit Sub
		
Bad: 
		FileClose()
		MsgBox(Err.Description & vbCrLf & S, CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Microsoft.VisualBasic.MsgBoxStyle), "Translate B6 to Hgz")
		SaveErrorInfo(Err.Description, S, Me.Name, "mnuTransB6ToHgz.Click")
		Exit Sub
	End Sub

    Private Sub mnuTransDigiloop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTransDigiloop.Click

        Dim blnUnix As Boolean
        Dim Filnum As Short
        Dim lineNos As Short
        Dim errNum As Short
        Dim DirName As String
        Dim BaseName As String
        Dim rawFIle As String
        Dim rawFileType As String
        Dim reponse As Short
        Dim Path As String
        Dim LvlFile As String
        Dim T As String
        Dim s As String
        On Error GoTo Bad
        ' Here the setting defaults to "c:\", so a first run starts the dialogs at the drive root.
        Path = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "c:\")
        '
        '   Initialize the common dialog control and open Digiloop .dgs file
        '
        If My.Computer.FileSystem.DirectoryExists(Path) Then
            OFD1.InitialDirectory = Path
            SFD1.InitialDirectory = Path
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If

        With OFD1
            .FileName = ""
            .Filter = "(*.dgs)|*.dgs|All Files (*.*)|*.*"
            .Title = "Open Digiloop File"
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        End With


        rawFIle = OFD1.FileName
        ' For example, "C:\data\loop1.dgs" gives extension ".dgs", stored as "dgs" under
        ' RawFileType, and DirName "C:\data\".
        rawFileType = VB.Replace(IO.Path.GetExtension(rawFIle), ".", "") ' filetype to extension
        DirName = IO.Path.GetDirectoryName(rawFIle) & "\"
        ' Setting the process current directory makes relative paths in later file calls resolve
        ' in the input file's folder.
        My.Computer.FileSystem.CurrentDirectory = DirName
        SaveSetting(My.Application.Info.Title, "Settings", "RawFileType", rawFileType)


        BaseName = GetBaseFName(rawFIle)
        ' ErrFile is not a local, so this name outlives the handler and is the file later shown by
        ' ViewFile after ChkLvlFile.
        ErrFile = BaseName & "_raw.err"

        '    SHOULD CHECK IF LVL FILE EXISTS. IF SO THEN ASK IF USER WANTS TO OVERWRITE OR DELETE IT
        LvlFile = BaseName & ".lvl"

        If My.Computer.FileSystem.FileExists(LvlFile) Then
            s = "LVL FILE EXISTS." & vbCrLf
            s = s & "DO YOU WANT TO OVERWRITE IT?"
            ' DefaultButton2 makes No the default, so pressing Enter keeps the existing .lvl file
            ' and ends the handler.
            reponse = MsgBox(s, CType(MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, Microsoft.VisualBasic.MsgBoxStyle))
            If reponse = CShort(MsgBoxResult.No) Then Exit Sub
            ' The old .lvl file is sent to the Recycle Bin rather than removed permanently, and
            ' only error dialogs are shown.
            FileIO.FileSystem.DeleteFile(LvlFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        End If

        'Determine output file attributes
        dlglvldefaults.ShowDialog()
        ' The dialog signals its outcome through Tag; an empty Tag ends the handler before any
        ' conversion is done.
        If dlglvldefaults.Tag = "" Then
            Exit Sub
        End If


        ' The wait cursor is set and Refresh repaints the form before the conversion, which may be
        ' slow; both the normal path and Bad restore the default cursor.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Refresh()
        Filnum = CShort(FreeFile())
        'open output file through Digiloop conversion module
        DigiloopToLvl(rawFIle, LvlFile, ErrFile, blnUnix, T)
        ' On a reported failure the defaults are not saved, so leveling parameters are kept only
        ' after a successful conversion.
        If T <> "" Then GoTo Bad

        dlglvldefaults.SaveDefaults()   '   save the leveling parameters against format.leveling file for future use


        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        If T <> "" Then
            MsgBox(T, MsgBoxStyle.OkOnly, "Translate Digiloop File")
            Exit Sub
        End If
        ' The temperature prediction offer depends on blnUnix as it stands after DigiloopToLvl;
        ' when blnUnix is True the prompt is skipped.
        If Not blnUnix Then
            reponse = MsgBox(".lvl file created." & vbCrLf & "Would you like to predict temperatures?", MsgBoxStyle.YesNo)
            If reponse = MsgBoxResult.Yes Then
                PredictTemps(LvlFile, errNum, T)
                If T <> "" Then MsgBox(T)
            End If
        End If
        reponse = MsgBox("Would you like to check the .lvl file now?", MsgBoxStyle.YesNo)
        If reponse = MsgBoxResult.Yes Then
            ' ChkLvlFile fills errNum and lineNos; lineNos is reported to the user as the warning
            ' count.
            Call ChkLvlFile(LvlFile, gblVOrder, gblVClass, errNum, lineNos, T)
            If T <> "" Then
                MsgBox(T, CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, Microsoft.VisualBasic.MsgBoxStyle), "Check Lvl File")
                ' FileClose releases any file the check left open before leaving.
                FileClose()
                Exit Sub
            Else
                ' Either count above zero opens the error file and offers an edit; for example, 0
                ' errors and 2 warnings still takes this branch.
                If errNum > 0 Or lineNos > 0 Then
                    MsgBox(Str(errNum) & " Errors found." & vbCrLf & Str(lineNos) & " Warnings found.", CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, Microsoft.VisualBasic.MsgBoxStyle), "Check lvl File")
                    Call ViewFile(ErrFile, True, 1, "Errors and Warnings", "P", False, False, False)
                    reponse = MsgBox("Edit the .lvl file?", MsgBoxStyle.YesNo, "Check .lvl file")
                    If reponse = MsgBoxResult.Yes Then
                        Call EditLvlFile(LvlFile)
                    End If
                Else
                    MsgBox("No errors found in .lvl file.", CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, Microsoft.VisualBasic.MsgBoxStyle), "Check .lvl file")
                End If
            End If
        End If

        Exit Sub

Bad: 
        FileClose()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        MsgBox(Err.Description & vbCrLf & T, CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Microsoft.VisualBasic.MsgBoxStyle), "Translate Digiloop File")
        SaveErrorInfo(Err.Description, T, Me.Name, "mnuTransDigiloop.Click")
    End Sub

    ''' <summary>
    ''' This handler takes three separate Digiloop files instead of one .dgs file; cancelling any of
    ''' the three dialogs ends it with nothing written.
    ''' </summary>
    Private Sub mnuTransDigiloopDSD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTransDigiloopDSD.Click

        Dim reponse As Short
        Dim lineNos As Short
        Dim errNum As Short
        Dim DirName As String
        Dim baseName As String
        Dim rawFileType As String
        Dim DigEquipFile As String
        Dim DigLvlngFile As String
        Dim DigSumryFile As String
        Dim LvlFilename As String
        Dim path As String
        Dim S As String
        Dim T As String = ""

        On Error GoTo Bad
        '
        '  Open DigiLOOP .dgs file
        '   Initialize the common dialog control
        '
        path = GetSetting(My.Application.Info.Title, "Settings", "BbkDirectory", "")
        If My.Computer.FileSystem.DirectoryExists(path) Then
            OFD1.InitialDirectory = path
            SFD1.InitialDirectory = path
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If

        With OFD1
            .FileName = ""
            .Filter = "Equipment Files (*.40A)|*.40A"
            .Title = "Open Digiloop Equipment File"
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        End With

        DigEquipFile = OFD1.FileName

        With OFD1
            .FileName = ""
            .Filter = "Leveling Files (*.41B)|*.41B"
            .Title = "Open Digiloop Leveling File"
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        End With

        DigLvlngFile = OFD1.FileName
        With OFD1
            .FileName = ""
            .Filter = "Summary Files (*.41A)|*.41A"
            .Title = "Open Digiloop Summary File"
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        End With

        DigSumryFile = OFD1.FileName

        ' The extension of the leveling (.41B) file, not the equipment or summary file, becomes
        ' the saved RawFileType, and that file's base name names the .lvl and error files.
        rawFileType = VB.Replace(IO.Path.GetExtension(DigLvlngFile), ".", "") 'filetype to extension
        DirName = IO.Path.GetDirectoryName(DigLvlngFile) & "\"
        SaveSetting(My.Application.Info.Title, "Settings", "RawFileType", rawFileType)


        '   Convert file type to .lvl
        '
        baseName = GetBaseFName(DigLvlngFile)
        ErrFile = baseName & "_raw.err"
        '    SHOULD CHECK IF LVL FILE EXISTS. IF SO THEN ASK IF USER WANTS TO OVERWRITE OR DELETE IT
        LvlFilename = baseName & ".lvl"

        If My.Computer.FileSystem.FileExists(LvlFilename) Then
            S = "LVL FILE EXISTS." & vbCrLf
            S = S & "DO YOU WANT TO OVERWRITE IT?"
            reponse = MsgBox(S, CType(MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, Microsoft.VisualBasic.MsgBoxStyle))
            If reponse = CShort(MsgBoxResult.No) Then Exit Sub
            FileIO.FileSystem.DeleteFile(LvlFilename, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        End If

        '
        'Determine output file attributes
        dlglvldefaults.ShowDialog()
        If dlglvldefaults.Tag = "" Then Exit Sub

        'open output file through Digiloop conversion module
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Refresh()

        ' All three chosen files and the derived output names go to DigiloopKernToLvl; T is empty
        ' on entry, so any text after the call comes from the conversion.
        DigiloopKernToLvl(DigEquipFile, DigSumryFile, DigLvlngFile, LvlFilename, ErrFile, T)
        If T <> "" Then GoTo Bad

        dlglvldefaults.SaveDefaults() 'save the leveling parameters against format.leveling file for future use

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        If T <> "" Then
            MsgBox(T, CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, Microsoft.VisualBasic.MsgBoxStyle), "Translate Digiloop File")
            Exit Sub
        End If

        ' Unlike the .dgs handler, this one always offers temperature prediction after a
        ' successful conversion.
        reponse = MsgBox(".lvl file created." & vbCrLf & "Would you like to predict temperatures?", MsgBoxStyle.YesNo)
        If reponse = MsgBoxResult.Yes Then
            PredictTemps(LvlFilename, errNum, T)
            If T <> "" Then MsgBox(T)
        End If

        reponse = MsgBox("Would you like to check the .lvl file now?", MsgBoxStyle.YesNo)
        If reponse = MsgBoxResult.Yes Then
            ' The check uses the global gblVOrder and gblVClass values, so the result depends on
            ' whatever they hold at the time of the call.
            Call ChkLvlFile(LvlFilename, gblVOrder, gblVClass, errNum, lineNos, T)
            If T <> "" Then
                MsgBox(T, CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, Microsoft.VisualBasic.MsgBoxStyle), "Check Lvl File")
                FileClose()
                Exit Sub
            Else
                If errNum > 0 Or lineNos > 0 Then
                    MsgBox(Str(errNum) & " Errors found." & vbCrLf & Str(lineNos) & " Warnings found.", CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, Microsoft.VisualBasic.MsgBoxStyle), "Check lvl File")
                    Call ViewFile(ErrFile, True, 1, "Errors and Warnings", "P", False, False, False)
                    reponse = MsgBox("Edit the .lvl file?", MsgBoxStyle.YesNo, "Check .lvl file")
                    If reponse = MsgBoxResult.Yes Then
                        Call EditLvlFile(LvlFilename)
                    End If
                Else
                    MsgBox("No errors found in .lvl file.", CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, Microsoft.VisualBasic.MsgBoxStyle), "Check .lvl file")
                End If
            End If
        End If

        Exit Sub
' Reached through a runtime error or a non-empty T; in the second case Err.Description is empty
' and the message shows only T.
Bad: 
        FileClose()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        MsgBox(Err.Description & vbCrLf & T, CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Microsoft.VisualBasic.MsgBoxStyle), "Translate Digiloop File")
        SaveErrorInfo(Err.Description, T, Me.Name, "mnuTransDigiloopDSD.Click")

    End Sub


    Private Sub mnuTransHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTransHelp.Click
        ' Sending F1 to the active control gives the same result as the user pressing the help
        ' key.
        SendKeys.Send("{F1}")
    End Sub

End Class
