' Adds 12 to hour fields below 5 in fixed-column text files, rewriting each file in place so
' early-afternoon times become 24-hour times. Each handler reads its source line by line and uses
' a record tag to choose the hour columns. It overwrites those two characters and copies every
' line to a temp file in gblAppDataFolder. It then deletes the source and renames the temp file to
' the source name. Any error jumps to a handler that closes all open files, shows the message and
' logs it through SaveErrorInfo.
Imports System.IO
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub mnuConvTimeHGZ_Click(sender As Object, e As EventArgs) Handles mnuConvTimeHGZ.Click
        'Hours before 5:00 are taken as afternoon hours: add 12
        Dim nChanged As Short
        Dim intInFile, intOutFile As Short
        Dim OpIn$ = ""
        Dim Hr, OldHr As Short
        Dim linep$ = ""

        On Error GoTo locerr
        intInFile = FreeFile()
        FileOpen(intInFile, BbkObsFile, OpenMode.Input)

        intOutFile = FreeFile()
        FileOpen(intOutFile, gblAppDataFolder & "temp.hgz", OpenMode.Output)
        Do Until EOF(intInFile)
            'Input from prolev file
            linep$ = LineInput(intInFile)

            ' Mid is 1-based, so the record tag is characters 7 to 10 of the line.
            Select Case Mid(linep$, 7, 4)
                Case "*40*"
                    'Convert sta time
                    OldHr = Val(Mid(linep$, 71, 2))
                    ' Val of a blank field gives 0, which is below 5 and would be written as "12".
                    ' The Trim test keeps an empty station time empty. For example "03" gives 3,
                    ' then 15, written back as "15"; "05" stays unchanged.
                    If Trim$(Mid(linep$, 71, 2)) <> "" AndAlso OldHr < 5 Then
                        Hr = OldHr + 12
                        'Hence get a new time
                        Mid(linep$, 71, 2) = Format$(Hr, "00")
                        nChanged += 1S
                    End If

                Case "*41*", "*42*"
                    ' These records carry two hours, at columns 26 and 30. Each is tested on its
                    ' own, so one line can add 2 to nChanged.
                    OldHr = Val(Mid(linep$, 26, 2))
                    If OldHr < 5 Then
                        Hr = OldHr + 12
                        'Hence get a new time
                        Mid(linep$, 26, 2) = Format$(Hr, "00")
                        nChanged += 1S
                    End If
                    OldHr = Val(Mid(linep$, 30, 2))
                    If OldHr < 5 Then
                        Hr = OldHr + 12
                        'Hence get a new time
                        Mid(linep$, 30, 2) = Format$(Hr, "00")
                        nChanged += 1S
                    End If
                Case "*43*"
                    OldHr = Val(Mid(linep$, 25, 2))
                    If OldHr < 5 Then
                        Hr = OldHr + 12
                        'Hence get a new time
                        Mid(linep$, 25, 2) = Format$(Hr, "00")
                        nChanged += 1S
                    End If

            End Select
            ' Every line is written, changed or not, so the output has the same records in the
            ' same order as the input.
            PrintLine(intOutFile, linep$)
        Loop
        ' Both files must be closed before Kill and Rename can act on them.
        FileClose(intInFile, intOutFile)

        ' The source is deleted first so that Rename can give the temp file the source's name.
        Kill(BbkObsFile)
        Rename(gblAppDataFolder & "temp.hgz", BbkObsFile)
        MsgBox(nChanged.ToString & " Changed.", MsgBoxStyle.OkOnly, My.Application.Info.Title)
        Exit Sub
locerr:
        ' FileClose with no arguments closes every file opened through FileOpen, including
        ' whichever of the two was open when the error occurred.
        FileClose()
        MsgBox(Err.Description, MsgBoxStyle.Critical, My.Application.Info.Title)
        SaveErrorInfo(Err.Description, "", Me.Name, "mnuConvTimeHGZ.Click")
    End Sub

    Private Sub mnuConvTimeLVL_Click(sender As Object, e As EventArgs) Handles mnuConvTimeLVL.Click
        'Hours before 5:00 are taken as afternoon hours: add 12
        'B column 52
        'C column 16
        'E column 44
        Dim nChanged As Short
        Dim intInFile, intOutFile As Short
        Dim OpIn$ = ""
        Dim Hr, OldHr As Short
        Dim linep$ = ""
        Dim lastdir$ = ""
        On Error GoTo locerr
        ' GetSetting returns "" when no directory has been saved. DirectoryExists is false for "",
        ' so the dialogs fall back to c:\.
        lastdir$ = GetSetting(My.Application.Info.Title, "Settings", "LastDirectory", "")
        If My.Computer.FileSystem.DirectoryExists(lastdir$) Then
            OFD1.InitialDirectory = lastdir$
            SFD1.InitialDirectory = lastdir$
        Else
            OFD1.InitialDirectory = "c:\"
            SFD1.InitialDirectory = "c:\"
        End If

        With OFD1
            .Filter = "lvl (*.lvl)|*.lvl|bok (*.bok)|*.bok"
            .FileName = ""
            .Title = "Open lvl File"
            .DefaultExt = "lvl"

            If .ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        End With
        OpIn$ = OFD1.FileName
        ' The directory is stored with a trailing backslash.
        lastdir$ = Path.GetDirectoryName(OFD1.FileName) & "\"
        'So when opened, it is remembered
        SaveSetting(My.Application.Info.Title, "Settings", "LastDirectory", lastdir$)

        intInFile = FreeFile()
        FileOpen(intInFile, OpIn$, OpenMode.Input)
        intOutFile = FreeFile()
        FileOpen(intOutFile, gblAppDataFolder & "temp.lvl", OpenMode.Output)
        Do Until EOF(intInFile)
            'Input from prolev file
            linep$ = LineInput(intInFile)
            ' The first character selects the record type; the hour sits at column 52 for B, 16
            ' for C and 44 for E.
            Select Case Strings.Left(linep$, 1)
                Case "B"
                    'Backsight
                    OldHr = Val(Mid(linep$, 52, 2))
                    If OldHr < 5 Then
                        Hr = OldHr + 12
                        'Hence get a new time
                        Mid(linep$, 52, 2) = Format$(Hr, "00")
                        nChanged += 1S
                    End If
                Case "C"
                    OldHr = Val(Mid(linep$, 16, 2))
                    If OldHr < 5 Then
                        Hr = OldHr + 12
                        'Hence get a new time
                        Mid(linep$, 16, 2) = Format$(Hr, "00")
                        nChanged += 1S
                    End If
                Case "E"
                    'Foresight/intermediate sights may have a time
                    OldHr = Val(Mid(linep$, 44, 2))
                    ' As with the station time, a blank E-record time is left blank rather than
                    ' becoming "12".
                    If Trim$(Mid(linep$, 44, 2)) <> "" AndAlso OldHr < 5 Then
                        Hr = OldHr + 12
                        'Hence get a new time
                        Mid(linep$, 44, 2) = Format$(Hr, "00")
                        nChanged += 1S
                    End If
            End Select
            PrintLine(intOutFile, linep$)
        Loop
        FileClose(intInFile, intOutFile)
        ' The chosen file itself is replaced: it is deleted, then the temp.lvl output is renamed
        ' to its path.
        Kill(OpIn$)

        Rename(gblAppDataFolder & "temp.lvl", OpIn$)
        MsgBox(nChanged.ToString & " Changed.", MsgBoxStyle.OkOnly, My.Application.Info.Title)
        Exit Sub
locerr:
        FileClose()
        MsgBox(Err.Description, MsgBoxStyle.Critical, My.Application.Info.Title)
        SaveErrorInfo(Err.Description, "", Me.Name, "mnuConvTimeLVL.Click")
    End Sub

End Class
