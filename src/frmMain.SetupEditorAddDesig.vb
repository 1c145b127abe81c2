' Handles three jobs on the main form. It sends the selected text in the edit window to an editing
' dialog chosen by file type and writes the dialog's result back over the selection. It rewrites
' the file named by BbkObsFile so that its "*30*" records carry current designations from Des. It
' also lets the user pick a description file and loads it with a reader chosen by extension. The
' dialogs return their result through Tag, where "" or "Canceled" means the text is left as it
' was. Errors in each routine are shown in a message box and passed to SaveErrorInfo.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Drawing.Printing

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ".afl" and ".bfl" do nothing, and unlisted types also fall through. Line breaks are removed
    ''' from the selection before it reaches a dialog. A CrLf is added to the returned text so the
    ''' replaced lines still end with a line break.
    ''' </summary>
    Public Sub SetupEditor(ByRef strFileType As String)
        Dim varTemp As Integer, strText As String, strBefore As String

        On Error GoTo SetupEditor_Error
        Select Case strFileType
            Case ".afl"
            Case ".bfl"
            Case ".hgz", ".hgz88", ".dat", ".lst", ".rst", ".z88", ".z29"
                If frmEdit.txtEdit.SelectionLength > 0 Then
                    varTemp = Val(Mid(frmEdit.sb.Items(0).Text, 7))
                    strText = Replace(frmEdit.txtEdit.SelectedText, vbCrLf, "")
                    frmBBKEditor.SetUpForm(strText)
                    strBefore = Strings.Left(frmEdit.txtEdit.Text, frmEdit.txtEdit.SelectionStart)
                    frmBBKEditor.ShowDialog(frmEdit)
                    If frmBBKEditor.Tag <> "" And frmBBKEditor.Tag <> "Canceled" Then
                        strText = frmBBKEditor.Tag & vbCrLf
                        frmEdit.txtEdit.SelectedText = strText
                        frmEdit.ChangesNotSaved = True
                    End If
                End If
            Case ".lvl", ".bok"
                If frmEdit.txtEdit.SelectionLength > 0 Then
                    ' A positive number at columns 93 to 97 of the selection takes priority. For
                    ' example, "  12 " gives 12 because Val skips blanks. Otherwise the number
                    ' after the first six characters of the first status bar item is used.
                    If Val(Mid(frmEdit.txtEdit.SelectedText, 93, 5)) > 0 Then
                        varTemp = Val(Mid(frmEdit.txtEdit.SelectedText, 93, 5))
                    Else
                        varTemp = Val(Mid(frmEdit.sb.Items(0).Text, 7))
                    End If
                    strText = Replace(frmEdit.txtEdit.SelectedText, vbCrLf, "")
                    frmlvlEditor.SetUpForm(strText, varTemp)
                    frmlvlEditor.ShowDialog()
                    ' Both tests are evaluated. A Tag of "" or "Canceled" leaves the selection and
                    ' the ChangesNotSaved flag untouched.
                    If frmlvlEditor.Tag <> "" And frmlvlEditor.Tag <> "Canceled" Then
                        strText = frmlvlEditor.Tag & vbCrLf
                        frmEdit.txtEdit.SelectedText = strText
                        frmEdit.ChangesNotSaved = True
                    End If
                End If
            Case ".txt"
                ' Both endings are needed, because "riload.txt" does not end with "ri.txt". The
                ' comparison ignores case because the name is lowercased.
                If (frmEdit.txtEdit.SelectionLength > 0) And (LCase(Strings.Right(frmEdit.EditFileName, 6)) = "ri.txt" Or
                                                              LCase(Strings.Right(frmEdit.EditFileName, 10)) =
                                                              "riload.txt") _
                    Then
                    strText = Replace(frmEdit.txtEdit.SelectedText, vbCrLf, "")
                    frmRIEdit.SetUpForm(strText)
                    strBefore = Strings.Left(frmEdit.txtEdit.Text, frmEdit.txtEdit.SelectionStart)
                    frmRIEdit.ShowDialog()
                    If frmRIEdit.Tag <> "" And frmRIEdit.Tag <> "Canceled" Then
                        strText = frmRIEdit.Tag & vbCrLf
                        frmEdit.txtEdit.SelectedText = strText
                        frmEdit.ChangesNotSaved = True
                    End If
                End If
        End Select

GoTo_Exit:
        Exit Sub

SetupEditor_Error:
        MsgBox(Err.Description, , "Setup File Type")
        SaveErrorInfo(Err.Description, "", Me.Name, "SetupEditor")
    End Sub


    ''' <summary>
    ''' Copies BbkObsFile line by line into Bbk.tmp, updating designation fields on the way, then
    ''' replaces the original with the copy and reports how many lines changed.
    ''' </summary>
    Private Sub mnuAddDesigToHgz_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAddDesigToHgz.Click
        Dim intFF1 As Short
        Dim intFF2 As Short
        Dim strLine As String = ""
        Dim shtChanged As Short
        Dim intPtr As Short
        Dim strExt As String = ""
        Dim strDescFile As String = ""
        Dim strFolder As String = ""

        On Error GoTo AddDesigToHgzError
        strFolder = GetSetting(My.Application.Info.Title, "Settings", "LastDirectory", "")
        ' strDescFile is empty here, so GetDescripFname always shows the open dialog. Cancelling
        ' ends the command before any file is touched.
        If mnuEdit.Enabled = False Then
            GetDescripFname(strFolder, strExt, strDescFile)
            If strDescFile = "" Then Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        intFF1 = FreeFile()
        FileOpen(intFF1, BbkObsFile, OpenMode.Input)
        intFF2 = FreeFile()
        FileOpen(intFF2, gblAppDataFolder & "Bbk.tmp", OpenMode.Output)
        Do Until EOF(intFF1)
            strLine = LineInput(intFF1)
            ' A designation record has "*30*" at columns 7 to 10 and a Des index at columns 11 to
            ' 14. For example, " 12 " gives intPtr 12. The name field is the 25 characters at
            ' columns 15 to 39.
            If Mid(strLine, 7, 4) = "*30*" Then
                intPtr = Val(Mid(strLine, 11, 4))
                ' Overwrites the field only when the trimmed texts differ and the Des entry is not
                ' blank, so a matching or blank entry is neither written nor counted.
                If Trim(Mid(strLine, 15, 25)) <> Trim(Strings.Left(Des(intPtr), 25)) And Trim(Des(intPtr)) <> "" Then
                    Mid(strLine, 15, 25) = Fmt3(Des(intPtr), 25)
                    shtChanged = shtChanged + 1
                End If
            End If
            ' Every line is written, changed or not, so the temporary file is a full copy.
            PrintLine(intFF2, strLine)
        Loop
        FileClose(intFF1, intFF2)
        ' The original goes to the recycle bin first, because Rename raises an error when the
        ' target name already exists.
        FileIO.FileSystem.DeleteFile(BbkObsFile, FileIO.UIOption.OnlyErrorDialogs,
                                          FileIO.RecycleOption.SendToRecycleBin)
        Rename(gblAppDataFolder & "Bbk.tmp", BbkObsFile)
        Cursor.Current = Cursors.Default
        MsgBox(shtChanged.ToString & " designations changed!")
        Exit Sub

AddDesigToHgzError:
        ' FileClose with no arguments closes every FileOpen handle, which releases both files when
        ' a failure happens partway through the copy.
        FileClose()
        Cursor.Current = Cursors.Default
        MsgBox(Err.Description)
        SaveErrorInfo(Err.Description, "", Me.Name, "mnuAddDesigToHgz.Click")
    End Sub

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Public Sub GetDescripFname(ByRef strLastFolder As String, ByRef Ext As String, ByRef DFile As String)
        Dim strErrors As String = "", strLine As String = "", intListFile As Short, strListFile As String = "",
            strDir As String = ""
        Dim Response As String, strNHData() As String, strTitles() As String

        On Error GoTo GetDescripFname_Error
        If My.Computer.FileSystem.DirectoryExists(strLastFolder) Then
            OFD1.InitialDirectory = strLastFolder
        Else
            OFD1.InitialDirectory = "c:\"
        End If

        If Not My.Computer.FileSystem.FileExists(DFile) Then
            With OFD1
                .Filter = "(Description Files)|*.ha;*.bbk;*.lst;*.des;*.dsc"
                .Title = "Open Description File"
                .FileName = ""
                .DefaultExt = ".dsc"
                .ShowDialog()
            End With
            DFile = OFD1.FileName
        End If
        ' The dialog's FileName was cleared before showing, so a cancelled dialog ends here with
        ' nothing loaded.
        If DFile = "" Then Exit Sub
        Ext = LCase(IO.Path.GetExtension(DFile))
        ' A name typed without an extension is read as a ".dsc" file.
        If Ext = "" Then
            Ext = ".dsc"
        End If
        ' ".lst", ".bbk" and ".ha" are all read by ReadGEODDESC through BbkDesFile. ".des" needs
        ' two readers, and the file path and its folder are then stored in the settings. Any other
        ' extension loads nothing.
        Select Case Ext
            Case ".des"
                ' Any error text from ReadFile stops the load before ReadDesFile runs.
                DesFile = DFile
                ReadFile(DesFile, strErrors)
                If strErrors <> "" Then
                    MsgBox(strErrors)
                    Exit Sub
                End If
                ReadDesFile(strErrors)
                If strErrors <> "" Then
                    MsgBox(strErrors)
                    Exit Sub
                End If
                frmDataSet.SetUpForm("des")
                strDir = Path.GetDirectoryName(DesFile) & "\"
                SaveSetting(My.Application.Info.Title, "Settings", "LastDesFullName", DesFile)
                SaveSetting(My.Application.Info.Title, "Settings", "LastDesDirectory", strDir)
            Case ".lst"
                BbkDesFile = DFile
                ReadGEODDESC(strErrors)
                If strErrors <> "" Then
                    MsgBox(strErrors)
                    Exit Sub
                End If
            Case ".bbk"
                BbkDesFile = DFile
                ReadGEODDESC(strErrors)
                If strErrors <> "" Then
                    MsgBox(strErrors)
                    Exit Sub
                End If
            Case ".ha"
                BbkDesFile = DFile
                ReadGEODDESC(strErrors)
                If strErrors <> "" Then
                    MsgBox(strErrors)
                    Exit Sub
                End If
            Case ".dsc"
                ReadDFile(DFile, strErrors)
                If strErrors <> "" Then
                    MsgBox(strErrors)
                    Exit Sub
                End If
        End Select

GetDescripFname_Exit:
        ' Reached only when the Select finishes without an early exit. The error handler also
        ' hides PB.
        PB.Visible = False
        Exit Sub
GetDescripFname_Error:
        FileClose()
        PB.Visible = False
        MsgBox(Err.Description & vbCrLf & strErrors, MsgBoxStyle.Exclamation, "GetDescripFname")
        SaveErrorInfo(Err.Description, strErrors, Me.Name, "GetDescripFname")
    End Sub

End Class
