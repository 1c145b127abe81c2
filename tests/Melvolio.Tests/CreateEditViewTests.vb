''' <summary>Create, Edit and View menu jobs, run through their menu items on a project copied from data/cev.</summary>
Public Class CreateEditViewTests
    ''' <summary>Copies data/cev to a fresh folder and opens cev.hgz through File > Open.</summary>
    Private Function OpenProject(Optional hgz As String = "cev.hgz") As String
        Dim dir = Path.Combine(Path.GetTempPath(), "cev" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(dir)
        For Each f In Directory.GetFiles(Path.Combine(Ui.AppDir, "data", "cev"))
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        Ui.Reset()
        Ui.PickFile(Path.Combine(dir, hgz))
        Ui.PickFile(Path.Combine(dir, "cev.des"))
        Ui.Run(Sub() Ui.Main.mnuFileOpenHgz.PerformClick())
        Return dir
    End Function

    ''' <summary>Answers frmAbstract with its first and last marks and a start elevation.</summary>
    Friend Shared Sub AnswerAbstract()
        Ui.Answer(Of Melvolio.frmAbstract)(Sub(f)
                                               f.cboStartMk.Text = f.cboStartMk.Items(0).ToString()
                                               f.cboEndMk.Text = f.cboEndMk.Items(f.cboEndMk.Items.Count - 1).ToString()
                                               f.txtStartEl.Text = "112.34567"
                                               f.cmdOkay.PerformClick()
                                           End Sub)
    End Sub

    <Fact>
    Public Sub CreateAbstractWritesAbsAndRewritesProject()
        Dim dir = OpenProject()
        AnswerAbstract()
        Ui.Run(Sub() Ui.Main.mnuCreateAbs.PerformClick())
        Dim abs = File.ReadAllText(Path.Combine(dir, "cev.abs"))
        Assert.Contains("0001 0002 0003", abs)
        ' The *30* records are rewritten with the abstract's distances and elevations.
        Assert.True(File.ReadAllText(Path.Combine(dir, "cev.hgz")).Contains("*30*0002L 512 1998               KM0.912   MT114.48024"),
                    String.Join("/", Ui.Messages))
        ' A first record without "VERTOBS " at column 11 stops the job before the abstract form.
        Dim hgz = Path.Combine(dir, "cev.hgz"), bad = File.ReadAllText(hgz).Replace("*AB*VERTOBS ", "*AB*VERTOBX ")
        File.WriteAllText(hgz, bad)
        AnswerAbstract()
        Ui.Run(Sub() Ui.Main.mnuCreateAbs.PerformClick())
        Assert.Contains("Error reading obs file", Ui.Messages)
        Assert.Equal(bad, File.ReadAllText(hgz))
    End Sub

    <Fact>
    Public Sub NewMinusOldComparesPathAndListsLevelLines()
        Dim dir = OpenProject()
        AnswerAbstract()
        Ui.Run(Sub() Ui.Main.mnuCreateAbs.PerformClick())
        ' The level-line lookup asks the web stand-in that tests/run.sh starts.
        Ui.Press("Get L-numbers", "Yes")
        Ui.Run(Sub() Ui.Main.mnuCreateNewMinOld.PerformClick())
        Dim nmo = File.ReadAllText(Path.Combine(dir, "cev.nmo"))
        Assert.True(nmo.Contains("NEW MINUS OLD COMPARISON"), String.Join("/", Ui.Messages))
        ' New 114.48024 against the published 114.480 of 0002.
        Assert.Contains("114.48024  114.48000    0.24", nmo)
        Assert.Contains("L22190, L26004", nmo)
        ' Described by a .dsc: 0001 first order class 1, 0002 with no published elevation, 0003
        ' third order. The mean is over the two compared marks, and both are counted.
        Dim dsc = File.ReadAllLines(Path.Combine(Ui.AppDir, "data", "tools", "sample.dsc")).ToList()
        dsc.Insert(6, "M 113.45566MT" & Space(15) & "3   ")
        dsc.Insert(4, "M" & Space(31))
        dsc.Insert(2, "M 112.34467MT" & Space(15) & "11  ")
        File.WriteAllLines(Path.Combine(dir, "cev.dsc"), dsc)
        Ui.Reset()
        Ui.PickFile(Path.Combine(dir, "cev.hgz"))
        Ui.PickFile(Path.Combine(dir, "cev.dsc"))
        Ui.Run(Sub() Ui.Main.mnuFileOpenHgz.PerformClick())
        Ui.Press("Get L-numbers", "No")
        Ui.Run(Sub() Ui.Main.mnuCreateNewMinOld.PerformClick())
        nmo = File.ReadAllText(Path.Combine(dir, "cev.nmo"))
        Assert.Matches("0001 AB1234 K 512 1998 RESET +112\.34567  112\.34467    1\.00", nmo)
        Assert.Matches("Mean difference +1\.00\r?\n", nmo)
        Assert.Matches("First Order Class 1 Bench Marks: 1\r?\n", nmo)
        Assert.Matches("Third Order Bench Marks: 1\r?\n", nmo)
    End Sub

    <Fact>
    Public Sub FindPathTreePicksTheShorterOfTwoPaths()
        ' loop.hgz runs 0001-0002 directly over 2 km and through 0003 over 0.5 + 0.5 km.
        Dim dir = OpenProject("loop.hgz")
        Ui.Run(Sub()
                   Dim strPath = "", sngDist As Single, dblDh As Double, strErr = ""
                   Melvolio.modSPath.NewNetwork()
                   Melvolio.modSPath.LoadNetwork(strErr)
                   Melvolio.modSPath.FindPathTree(1, 2, strPath, sngDist, dblDh, strErr)
                   Assert.Equal("", strErr)
                   Assert.Equal("0001 0003 0002", Trim(strPath))
                   Assert.Equal(1.0!, sngDist)
                   ' An unknown end mark comes back through ErrMsg.
                   Melvolio.modSPath.FindPathTree(1, 9, strPath, sngDist, dblDh, strErr)
                   Assert.Equal("Ending node not found", strErr)
               End Sub)
        ' 0001-0002 run twice more, over 0.4 km at 07:00 and 0.6 km at 09:30: the link keeps the
        ' smallest of its three distances, whatever their order.
        Dim hgz = Path.Combine(dir, "loop.hgz")
        File.WriteAllText(hgz, File.ReadAllText(hgz).Replace("000120*AB*",
            "000120*41*24031500010002Q07000745C12.514.012 12           KM0.400MT2.13456   JDS" & vbCrLf &
            "000130*41*24031500010002Q09301015C12.514.012 12           KM0.600MT2.13456   JDS" & vbCrLf & "000140*AB*"))
        Ui.Run(Sub()
                   Dim strPath = "", sngDist As Single, dblDh As Double, strErr = ""
                   Melvolio.modSPath.NewNetwork()
                   Melvolio.modSPath.LoadNetwork(strErr)
                   Melvolio.modSPath.FindPathTree(1, 2, strPath, sngDist, dblDh, strErr)
                   Assert.Equal("0001 0002", Trim(strPath))
                   Assert.Equal(0.4!, sngDist)
               End Sub)
    End Sub

    <Fact>
    Public Sub ListingOfAdjBmsTakesMarksTheDescriptionAdds()
        ' big.des adds mark 0005 to the project's three, and adj.out adjusts it.
        Dim dir = OpenProject()
        Ui.PickFile(Path.Combine(dir, "big.des"))
        Ui.PickFile(Path.Combine(dir, "adj.out"))
        Ui.Run(Sub() Ui.Main.mnuCreateBmList.PerformClick())
        Assert.True(Ui.Messages.Contains("Adjusted BM listing created!"), String.Join("/", Ui.Messages))
        Dim bms = File.ReadAllLines(Path.Combine(dir, "cev.bms"))
        Assert.Matches("^0005  P 512 2003 +100\.000 +328\.083$", bms.Last())
    End Sub

    ''' <summary>
    ''' Raises Activated and a key release on a shown record editor, as the platform would, and hands
    ''' back what went wrong: the error they threw, or that the editor closed; "" if nothing.
    ''' </summary>
    Private Function StatusEventsFault(f As Form) As String
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Try
            GetType(Form).GetMethod("OnActivated", flags).Invoke(f, {EventArgs.Empty})
            GetType(Control).GetMethod("OnKeyUp", flags).Invoke(f, {New KeyEventArgs(Keys.Insert)})
        Catch ex As Reflection.TargetInvocationException
            Return f.Name & ": " & ex.InnerException.ToString()
        End Try
        Return If(f.Visible, "", f.Name & " closed")
    End Function

    <Fact>
    Public Sub CreateRILoadScriptWritesAnRCRecord()
        Dim dir = OpenProject()
        Dim strFault = "editor not shown"
        Ui.Answer(Of Melvolio.dlgRIRecType)(Sub(f)
                                                f.optRC.Checked = True
                                                f.OKButton.PerformClick()
                                            End Sub)
        Ui.Answer(Of Melvolio.frmRIEdit)(Sub(f)
                                             strFault = StatusEventsFault(f)
                                             ' An RC record has its type and 16 fields.
                                             Assert.Equal(17, f.DGV1.Rows.Count)
                                             Dim arrVal = {"396", "28107", "MDOT", "BLTLAB", "20230914", "20.0", "C"}
                                             For i = 0 To arrVal.Length - 1
                                                 f.DGV1.Rows(i + 1).Cells(1).Value = arrVal(i)
                                             Next
                                             f.cmdSave.PerformClick()
                                         End Sub)
        Ui.Run(Sub() Ui.Main.mnuCreateRIScript.PerformClick())
        Assert.True(strFault = "", strFault)
        Dim strLine = File.ReadAllLines(Path.Combine(dir, "cevRI.txt"))(0)
        Assert.Equal("RC, 396, 28107, MDOT, BLTLAB, 20230914, 20.0, C" & String.Concat(Enumerable.Repeat(", ", 9)), strLine)
        ' Exit in the record editor, from Insert Line and from Create, writes nothing.
        Ui.Answer(Of Melvolio.dlgRIRecType)(Sub(f) f.OKButton.PerformClick())
        Ui.Answer(Of Melvolio.frmRIEdit)(Sub(f) f.cmdExit.PerformClick())
        ' The script is then open for line-by-line editing.
        Ui.Run(Sub()
                   Assert.Equal(Path.Combine(dir, "cevRI.txt"), Editor.EditFileName)
                   Editor.mnuInsLine.PerformClick()
                   Assert.DoesNotContain("Canceled", Editor.txtEdit.Text)
                   CloseEditor()
               End Sub)
        Ui.Press("Overwrite", "Yes")
        Ui.Answer(Of Melvolio.dlgRIRecType)(Sub(f) f.OKButton.PerformClick())
        Ui.Answer(Of Melvolio.frmRIEdit)(Sub(f) f.cmdExit.PerformClick())
        Ui.Run(Sub() Ui.Main.mnuCreateRIScript.PerformClick())
        Assert.Equal({strLine}, File.ReadAllLines(Path.Combine(dir, "cevRI.txt")))
    End Sub

    ''' <summary>Answers frmSelectPoints by picking the first mark and pressing the given button.</summary>
    Private Sub AnswerSelectPoints(strButton As String)
        Ui.Answer(Of Melvolio.frmSelectPoints)(Sub(f)
                                                   f.lstPoints.SelectedIndex = 0
                                                   Ui.ClickButton(f, strButton)
                                               End Sub)
    End Sub

    <Fact>
    Public Sub GhilaniAdjustWritesFixedMarkAndSections()
        Dim dir = OpenProject()
        AnswerSelectPoints("Okay")
        Ui.Answer(Of Melvolio.frmEdit)(Sub(f) f.cmdCancel.PerformClick())
        Ui.Run(Sub() Ui.Main.mnuGAdjust.PerformClick())
        Dim dat = File.ReadAllLines(Path.Combine(dir, "cev.dat"))
        Assert.Equal({"ROUTE 29 CORRIDOR BENCH MARKS HOWARD COUNTY MD", "1 4 ", "0001 112.346"}, dat.Take(3).ToArray())
        Assert.Equal(7, dat.Length)
    End Sub

    <Fact>
    Public Sub GhilaniAdjustCancelWritesNothing()
        Dim dir = OpenProject()
        AnswerSelectPoints("Cancel")
        Ui.Run(Sub() Ui.Main.mnuGAdjust.PerformClick())
        Assert.False(File.Exists(Path.Combine(dir, "cev.dat")))
    End Sub

    <Fact>
    Public Sub StarnetAdjustWritesMarksByPid()
        Dim dir = OpenProject()
        AnswerSelectPoints("Okay")
        Ui.Answer(Of Melvolio.dlgOptions)(Sub(f)
                                              f.Option_1.Checked = True
                                              f.OKButton.PerformClick()
                                          End Sub)
        Ui.Answer(Of Melvolio.frmEdit)(Sub(f) f.cmdCancel.PerformClick())
        Ui.Run(Sub() Ui.Main.mnuSAdjust.PerformClick())
        Dim dat = File.ReadAllText(Path.Combine(dir, "cev.dat"))
        Assert.True(dat.Contains("E   AB1234   112.346   !"), dat)
    End Sub

    ''' <summary>Every control inside c, nested ones included.</summary>
    Private Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>Answers the next VB InputBox of the given title with the given text.</summary>
    Private Sub AnswerInputBox(strTitle As String, strText As String)
        Ui.Answer(Function(f) f.Text = strTitle,
                  Sub(f)
                      AllControls(f).OfType(Of TextBox)().First().Text = strText
                      Ui.ClickButton(f, "OK")
                  End Sub)
    End Sub

    <Fact>
    Public Sub ProjectReportWritesEverySection()
        Dim dir = OpenProject()
        AnswerInputBox("PARTY CHIEF", "J D Smith")
        For i = 1 To 16
            Dim n = i
            Ui.Answer(Of Melvolio.frmRptData)(Sub(f)
                                                  f.txtData.Text = "SECTION TEXT " & n
                                                  f.mnuOkay.PerformClick()
                                              End Sub)
        Next
        Ui.Run(Sub() Ui.Main.mnuCreateProjRpt.PerformClick())
        Assert.True(Ui.Messages.Contains("Project report created!"), String.Join("/", Ui.Messages))
        Dim rpt = File.ReadAllText(Path.Combine(dir, "ProjRpt.txt"))
        Assert.Contains("J D SMITH - CHIEF OF PARTY", rpt)
        Assert.Contains("SECTION TEXT 1", rpt)
        ' The problems question is answered No, so that section says None.
        Assert.Matches("Problems\s+None\.", rpt)
        ' The statistics and new-minus-old files it lacked were made on the way.
        Assert.True(File.Exists(Path.Combine(dir, "cev.stt")))
    End Sub


    ''' <summary>Runs Create > Running List on a file of the project, sorted by the given option.</summary>
    Private Function RunningList(strFile As String, intSort As Integer) As String()
        Dim dir = OpenProject()
        Ui.PickFile(Path.Combine(dir, strFile))
        Ui.Answer(Of Melvolio.dlgSortOpt)(Sub(f)
                                              f.Controls.Find("Option1_" & intSort, True).OfType(Of RadioButton)().First().Checked = True
                                              f.OKButton.PerformClick()
                                          End Sub)
        Ui.Run(Sub() Ui.Main.mnuCreateRunList.PerformClick())
        Return File.ReadAllLines(Path.Combine(dir, "cev.rlst"))
    End Function

    <Fact>
    Public Sub RunningListFromHgzSortsByDistance()
        Dim rlst = RunningList("cev.hgz", 5)
        Dim rows = rlst.Where(Function(l) l.StartsWith("000")).ToArray()
        Assert.True(rows.Length = 4, String.Join(vbLf, rlst))
        Assert.StartsWith("0002", rows(0))
    End Sub

    <Fact>
    Public Sub RunningListFromLvlListsSections()
        Dim rlst = RunningList("cev.lvl", 0)
        Assert.True(rlst.Any(Function(l) l.Contains("K 512 1998")), String.Join(vbLf, rlst))
    End Sub

    <Fact>
    Public Sub StatisticsSummariesTheRunnings()
        Dim dir = OpenProject()
        Ui.Run(Sub() Ui.Main.mnuCreateStats.PerformClick())
        Dim stt = File.ReadAllText(Path.Combine(dir, "cev.stt"))
        Assert.Contains("Total No. Runnings:    4", stt)
        Assert.Contains("Total Distance (km):   3.50", stt)
    End Sub

    <Fact>
    Public Sub TransmittalWritesTheCountsAndOpensTheFile()
        Dim dir = OpenProject()
        Ui.Answer(Of Melvolio.frmTrans)(Sub(f)
                                            f.txtCompDisk.Text = "1"
                                            f.txtDiskItems_1.Text = "2"
                                            f.txtAddress_1.Text = "MDOT SURVEYS"
                                            ' Its OK handler opens the editor itself, so it runs after this answer returns.
                                            f.BeginInvoke(New MethodInvoker(AddressOf f.cmdOkay.PerformClick))
                                        End Sub)
        Ui.Answer(Of Melvolio.frmEdit)(Sub(f) f.cmdCancel.PerformClick())
        Ui.Run(Sub() Ui.Main.mnuCreTrans.PerformClick())
        Dim strText = File.ReadAllText(Path.Combine(dir, "Transmit.txt"))
        Assert.Contains("TRANSMITTAL OF GEODETIC LEVELING PROJECT MATERIAL", strText)
        Assert.Contains("1 Computer Disk(s) Containing:", strText)
        Assert.Contains("MDOT SURVEYS", strText)
        Assert.True(Ui.Messages.Contains("Transmittal created!"))
    End Sub


    ''' <summary>The program's shared editor window.</summary>
    Private ReadOnly Property Editor As Melvolio.frmEdit
        Get
            Return Melvolio.My.MyProject.Forms.frmEdit
        End Get
    End Property

    ''' <summary>
    ''' Closes the shared editor without its save prompt, so the next job gets a fresh one. Under Mono
    ''' a modal dialog shown over it can leave it disabled, and a disabled form ignores Close.
    ''' </summary>
    Private Sub CloseEditor()
        Editor.EditFileMode = "View"
        Editor.Enabled = True
        Editor.Close()
    End Sub

    ''' <summary>Selects the editor's line that starts with the given text, its line break included.</summary>
    Private Sub SelectLine(strStart As String)
        Dim t = Editor.txtEdit.Text
        Dim i = t.IndexOf(strStart)
        Editor.txtEdit.Select(i, t.IndexOf(vbLf, i) + 1 - i)
    End Sub

    <Fact>
    Public Sub EditAdjSavesTheEditedFile()
        Dim dir = OpenProject()
        File.WriteAllText(Path.Combine(dir, "cev.dat"), "ROUTE 29" & vbCrLf & "1 4" & vbCrLf)
        Ui.Answer(Of Melvolio.frmEdit)(Sub(f)
                                           f.txtEdit.Text &= "0001 112.346" & vbCrLf
                                           f.mnuSaveFile.PerformClick()
                                           f.cmdCancel.PerformClick()
                                       End Sub)
        Ui.Run(Sub() Ui.Main.mnuEditAdj.PerformClick())
        Assert.Equal({"ROUTE 29", "1 4", "0001 112.346"}, File.ReadAllLines(Path.Combine(dir, "cev.dat")))
    End Sub

    <Fact>
    Public Sub EditLvlFileEditsARecordInTheLvlEditor()
        Dim dir = OpenProject()
        Ui.PickFile(Path.Combine(dir, "cev.lvl"))
        Ui.Run(Sub() Ui.Main.mnuEditLvl.PerformClick())
        Dim strRec = File.ReadAllLines(Path.Combine(dir, "cev.lvl"))(2)
        Dim strFault = "editor not shown"
        Ui.Answer(Of Melvolio.frmlvlEditor)(Sub(f)
                                                strFault = StatusEventsFault(f)
                                                f.cmdSave.PerformClick()
                                            End Sub)
        Ui.Answer(Of Melvolio.frmlvlEditor)(Sub(f) f.cmdSave.PerformClick())
        ' A value the on-screen keyboard lets in and Save refuses (it overflows the conversion).
        Ui.Answer(Of Melvolio.frmlvlEditor)(Sub(f)
                                                f.DGV1.Rows(3).Cells(1).Value = "&HFFFFFFFFFFFFFFFFFFFF"
                                                f.BeginInvoke(New MethodInvoker(AddressOf f.cmdSave.PerformClick))
                                            End Sub)
        Ui.Run(Sub()
                   Assert.Equal(Path.Combine(dir, "cev.lvl"), Editor.EditFileName)
                   Assert.Equal("Linebyline", Editor.EditFileMode)
                   ' What a double click on the B record hands its editor; saving rebuilds it unchanged.
                   Dim lvlEd = Melvolio.My.MyProject.Forms.frmlvlEditor
                   lvlEd.SetUpForm(strRec, 3)
                   lvlEd.ShowDialog()
                   Assert.Equal(strRec, CStr(lvlEd.Tag))
                   ' An offsets record, its foresight below the datum point (B in column 49), saved unchanged.
                   Dim strORec = "O    1  1.23456  3 0.05 A    2  0.98765  3 0.06 B CULVERT"
                   lvlEd.SetUpForm(strORec, 4)
                   lvlEd.ShowDialog()
                   Assert.Equal(strORec, CStr(lvlEd.Tag))
                   ' The refused Save hands back nothing, not the record saved before.
                   lvlEd.SetUpForm(strRec, 3)
                   lvlEd.ShowDialog()
                   Assert.Equal("", CStr(lvlEd.Tag))
                   CloseEditor()
               End Sub)
        Assert.True(strFault = "", strFault)
    End Sub

    ''' <summary>Types a key into a row's value through the record editor's own key handling; hands back the key let in.</summary>
    Private Function TypeKey(dgv As DataGridView, intRow As Integer, ch As Char) As Char
        dgv.CurrentCell = dgv.Rows(intRow).Cells(1)
        dgv.BeginEdit(True)
        Dim e As New KeyPressEventArgs(ch)
        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dgv.EditingControl, {e})
        dgv.CancelEdit()
        Return e.KeyChar
    End Function

    <Fact>
    Public Sub EditVertObsLineByLineEditsARecordAndSaves()
        Dim dir = OpenProject()
        Ui.Run(Sub() Ui.Main.mnuEditLbyL.PerformClick())
        ' In a Section Running, Number of Setups takes digits and Temperature Scale upper-cases c.
        Dim strFault = "editor not shown", strKeys = ""
        Ui.Answer(Of Melvolio.frmBBKEditor)(Sub(f)
                                                strFault = StatusEventsFault(f)
                                                strKeys = TypeKey(f.DGV1, 12, "4"c) & TypeKey(f.DGV1, 7, "c"c)
                                                f.cmdExit.PerformClick()
                                            End Sub)
        Ui.Answer(Of Melvolio.frmBBKEditor)(Sub(f) f.cmdSave.PerformClick())
        Ui.Run(Sub()
                   Assert.Equal(Path.Combine(dir, "cev.hgz"), Editor.EditFileName)
                   SelectLine("000090*41*")
                   Editor.mnuEditLine_Click(Editor.mnuEditLine, EventArgs.Empty)
                   SelectLine("000060*30*")
                   Editor.mnuEditLine_Click(Editor.mnuEditLine, EventArgs.Empty)
                   Editor.mnuSaveFile.PerformClick()
                   CloseEditor()
               End Sub)
        Assert.Contains("000060*30*0002L 512 1998", File.ReadAllText(Path.Combine(dir, "cev.hgz")))
        Assert.Equal(18, File.ReadAllLines(Path.Combine(dir, "cev.hgz")).Length)
        Assert.True(strFault = "", strFault)
        Assert.Equal("4C", strKeys)
    End Sub

    <Fact>
    Public Sub EditMultipleLinesOpensTheProjectForFreeEditing()
        Dim dir = OpenProject()
        Ui.Run(Sub()
                   Ui.Main.mnuEditMult.PerformClick()
                   Assert.Equal("Edit", Editor.EditFileMode)
                   Assert.Contains("*41*24031500010002", Editor.txtEdit.Text)
                   ' Saving emptied text saves nothing and keeps the file.
                   Editor.txtEdit.Text = ""
                   Editor.mnuSaveFile.PerformClick()
                   CloseEditor()
               End Sub)
        Assert.True(Ui.Messages.Contains("No data to save!"), String.Join("/", Ui.Messages))
        Assert.Equal(18, File.ReadAllLines(Path.Combine(dir, "cev.hgz")).Length)
    End Sub

    <Fact>
    Public Sub EditorCloseKeepsEditsThatWereNotSaved()
        OpenProject()
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' A cut through the menu, then the window activated again, as on coming back from another window.
        Ui.Run(Sub()
                   Ui.Main.mnuEditMult.PerformClick()
                   SelectLine("000060*30*")
                   Editor.mnuCut.PerformClick()
                   GetType(Form).GetMethod("OnActivated", flags).Invoke(Editor, {EventArgs.Empty})
                   Editor.Close()
               End Sub)
        Assert.True(Ui.Messages.Contains("Save Changes?"), String.Join("/", Ui.Messages))
        ' An unnamed text: Yes to saving, then the save dialog cancelled, leaves it open, from the menu and from the title bar.
        For i = 1 To 2
            Ui.Press("Save Changes?", "Yes")
            Ui.Answer(Function(f) f.Text = "Save File As...", Sub(f) Ui.ClickButton(f, "Cancel"))
        Next
        Ui.Run(Sub()
                   Ui.Main.mnuEditMult.PerformClick()
                   Editor.EditFileName = ""
                   Editor.txtEdit.Text &= "EDITED"
                   Editor.mnuCloseEditor.PerformClick()
                   Assert.True(Editor.Visible, String.Join("/", Ui.Messages))
                   Editor.Close()
                   Assert.True(Editor.Visible, String.Join("/", Ui.Messages))
                   Assert.EndsWith("EDITED", Editor.txtEdit.Text)
                   CloseEditor()
               End Sub)
        ' A Replace All that keeps the length asks too.
        Ui.Press("replace all occurrences", "Yes")
        Ui.Run(Sub()
                   Ui.Main.mnuEditMult.PerformClick()
                   GetType(Form).GetMethod("OnActivated", flags).Invoke(Editor, {EventArgs.Empty})
                   Editor.mnuFind.PerformClick()
                   Editor.txtFind.Text = "JDS"
                   Editor.txtReplace.Text = "ABC"
                   Editor.cmdReplaceAll.PerformClick()
                   Editor.Close()
               End Sub)
        Assert.Equal(2, Ui.Messages.Where(Function(m) m = "Save Changes?").Count())
    End Sub

    <Fact>
    Public Sub DeleteSecondToLastLinesKeepsTheHeader()
        Dim dir = OpenProject()
        Ui.Run(Sub() Ui.Main.mnuDel2N.PerformClick())
        Dim hgz = File.ReadAllLines(Path.Combine(dir, "cev.hgz"))
        Assert.True(Ui.Messages.Contains("Second through last lines deleted!"), String.Join("/", Ui.Messages))
        Assert.Equal("000010*AB*VERTOBS MDOT  MARYLAND DEPARTMENT OF TRANSPORTATION     88    " & Format(Today, "yyyyMMdd"), hgz(0))
        ' A first line shorter than 72 characters still gets the date in columns 73 to 80.
        File.WriteAllText(Path.Combine(dir, "cev.hgz"), "000010*AB*VERTOBS MDOT" & vbCrLf & "000020*10*L  27345" & vbCrLf)
        Ui.Run(Sub() Ui.Main.mnuDel2N.PerformClick())
        Assert.Equal({"000010*AB*VERTOBS MDOT".PadRight(72) & Format(Today, "yyyyMMdd")}, File.ReadAllLines(Path.Combine(dir, "cev.hgz")))
    End Sub

    <Fact>
    Public Sub EditInstAndRodsOpenTheSupportFiles()
        OpenProject()
        Ui.Run(Sub()
                   Ui.Main.mnuEditInstDat.PerformClick()
                   Assert.Contains("LEICA           DNA03", Editor.txtEdit.Text)
                   Ui.Main.mnuEditRods.PerformClick()
                   Assert.Contains("39628107   BLTLAB", Editor.txtEdit.Text)
                   CloseEditor()
               End Sub)
    End Sub


    <Fact>
    Public Sub EditDefaultsWritesTheProjectRecordAndLevelDefaults()
        Dim dir = OpenProject()
        Ui.Answer(Of Melvolio.frmDataSet)(Sub(f)
                                              f.txtProjTitle.Text = "ROUTE 29 RELEVELING"
                                              f.txtJobCode.Text = "MD"
                                              f.BeginInvoke(New MethodInvoker(AddressOf f.cmdOkay.PerformClick))
                                          End Sub)
        Ui.Answer(Of Melvolio.dlglvldefaults)(Sub(f)
                                                  f.txtObserver.Text = "JDS"
                                                  f.BeginInvoke(New MethodInvoker(AddressOf f.OKButton.PerformClick))
                                              End Sub)
        Ui.Run(Sub() Ui.Main.mnuEditDefaults.PerformClick())
        ' Record 0 of the project's description holds the title.
        Dim des = Text.Encoding.ASCII.GetString(File.ReadAllBytes(Path.Combine(dir, "cev.des")))
        Assert.True(des.Contains("AROUTE 29 RELEVELING"), String.Join("/", Ui.Messages))
        Assert.Equal("JDS", GetSetting("Melvolio", "Defaults", "Observer", ""))
    End Sub

    <Fact>
    Public Sub EditReportAndTransmittalOpenTheFolderFiles()
        Dim dir = OpenProject()
        ' The modal editor is the shared one: one an earlier job left shown or disabled refuses ShowDialog.
        Ui.Run(Sub()
                   CloseEditor()
               End Sub)
        File.WriteAllText(Path.Combine(dir, "ProjRpt.txt"), "PROJECT REPORT" & vbCrLf)
        File.WriteAllText(Path.Combine(dir, "Transmit.txt"), "TRANSMITTAL" & vbCrLf)
        Dim seen As New List(Of String)
        For i = 1 To 2
            Ui.Answer(Of Melvolio.frmEdit)(Sub(f)
                                               seen.Add(f.EditFileMode & " " & f.txtEdit.Text.Trim())
                                               f.cmdCancel.PerformClick()
                                           End Sub)
        Next
        Ui.Run(Sub()
                   Ui.Main.mnuEditRpt.PerformClick()
                   Ui.Main.mnuEditTransmittal.PerformClick()
               End Sub)
        Assert.True(seen.Count = 2, String.Join("/", Ui.Messages))
        Assert.Equal({"AllChar PROJECT REPORT", "AllChar TRANSMITTAL"}, seen)
    End Sub

    <Fact>
    Public Sub EditResetFileOpensTheOpenResetFile()
        Dim dir = OpenProject()
        ' The reset file File > Open Reset would have set.
        Dim str90 = "000175*90*MD-024AB1234 K 512 1998               390761 0012        1998M112.3457"
        File.WriteAllText(Path.Combine(dir, "cev.hgz88"), File.ReadAllText(Path.Combine(dir, "cev.hgz")).Replace("000180*AB*",
            str90 & vbCrLf & "000178*92*MD-024AB1236 K 1 RESET 2024                              2024M112.3391" & vbCrLf & "000180*AB*"))
        Melvolio.modWriteDesc.RstObsFile = Path.Combine(dir, "cev.hgz88")
        ' A good Save of the *92* record, then a Save the editor refuses for a bad elevation in the *90* record.
        Ui.Answer(Of Melvolio.frmBBKEditor)(Sub(f) f.cmdSave.PerformClick())
        Ui.Answer(Of Melvolio.frmBBKEditor)(Sub(f)
                                                f.DGV1.Rows(10).Cells(1).Value = "97.6I53"
                                                f.BeginInvoke(New MethodInvoker(AddressOf f.cmdSave.PerformClick))
                                            End Sub)
        Ui.Run(Sub()
                   Ui.Main.mnuEditRstFile.PerformClick()
                   Assert.Equal(Path.Combine(dir, "cev.hgz88"), Editor.EditFileName)
                   Assert.Equal("Linebyline", Editor.EditFileMode)
                   SelectLine("000178*92*")
                   Editor.mnuEditLine_Click(Editor.mnuEditLine, EventArgs.Empty)
                   CloseEditor()
                   ' Opened again, as Mono's text box selects nothing after a replacement.
                   Ui.Main.mnuEditRstFile.PerformClick()
                   SelectLine("000175*90*")
                   Editor.mnuEditLine_Click(Editor.mnuEditLine, EventArgs.Empty)
                   ' The refused Save leaves the *90* line as it was.
                   Assert.True(Editor.txtEdit.Text.Contains(str90 & vbCrLf & "000178*92*"), String.Join("/", Ui.Messages))
                   CloseEditor()
               End Sub)
    End Sub

    <Fact>
    Public Sub EditorMenusFindReloadAndPrint()
        Dim dir = OpenProject()
        Dim strPrintForm As String = Nothing
        Ui.Answer(Function(f) f.Text = "Print",
                  Sub(f)
                      strPrintForm = f.GetType().FullName
                      Ui.ClickButton(f, "Cancel")
                  End Sub)
        Ui.Run(Sub()
                   Ui.Main.mnuEditMult.PerformClick()
                   Dim t = Editor.txtEdit
                   ' Find: the search box and Find Next select the match.
                   Editor.mnuFind.PerformClick()
                   Editor.txtFind.Text = "*43*240316"
                   Editor.cmdFindNext.PerformClick()
                   Assert.Equal("*43*240316", t.SelectedText)
                   ' Reload drops an edit and shows the file again.
                   Dim strFile = t.Text
                   t.Text = "EDITED"
                   Editor.mnuReload.PerformClick()
                   Assert.Equal(strFile, t.Text)
                   ' Print reaches the print dialog with the text it wrote.
                   Editor.mnuFilePrint.PerformClick()
                   CloseEditor()
               End Sub)
        Assert.False(Ui.Messages.Any(Function(m) m.Contains("not found")), String.Join("/", Ui.Messages))
        Assert.True(strPrintForm IsNot Nothing, String.Join("/", Ui.Messages))
    End Sub


    <Fact>
    Public Sub VertObsRecordEditorClosedByItsTitleBarLeavesTheLine()
        Dim dir = OpenProject()
        Ui.Run(Sub() Ui.Main.mnuEditLbyL.PerformClick())
        Ui.Answer(Of Melvolio.frmBBKEditor)(Sub(f) f.Close())
        Ui.Run(Sub()
                   Dim strText = Editor.txtEdit.Text
                   SelectLine("000060*30*")
                   Editor.mnuEditLine_Click(Editor.mnuEditLine, EventArgs.Empty)
                   Assert.Equal(strText, Editor.txtEdit.Text)
                   CloseEditor()
               End Sub)
    End Sub
End Class
