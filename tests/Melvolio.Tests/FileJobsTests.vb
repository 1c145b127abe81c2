Imports System.Reflection

''' <summary>The File, Options and Help menu jobs, run through their menu items.</summary>
Public Class FileJobsTests
    ''' <summary>A new lower-case folder holding copies of the named test files.</summary>
    Private Shared Function Folder(ParamArray names() As String) As String
        ' Each call makes its own folder from a full 32-digit GUID in lower-case hex, so tests
        ' never share files and the path holds no capitals.
        Dim dir = Path.Combine("/tmp", "melvfile" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        For Each n In names
            Dim src = Path.Combine(Ui.AppDir, "data", "file", n)
            ' A name missing from data/file is taken from data/sample; if it is in neither,
            ' File.Copy throws and the test fails here. The same name given twice also throws,
            ' since the copy does not overwrite.
            If Not File.Exists(src) Then src = Path.Combine(Ui.AppDir, "data", "sample", n)
            File.Copy(src, Path.Combine(dir, n))
        Next
        Return dir
    End Function

    ''' <summary>Queues Cancel for the next open or save dialog.</summary>
    Friend Shared Sub CancelFile()
        ' The dialog is recognised by a private instance field named owner on its type, not by its
        ' title, and then its Cancel button is pressed.
        Ui.Answer(Function(f) f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance) IsNot Nothing,
                  Sub(f) Ui.ClickButton(f, "Cancel"))
    End Sub

    ''' <summary>Queues a reply for the next InputBox.</summary>
    Friend Shared Sub Reply(text As String)
        ' Only a form from outside the Melvolio assembly that holds a text box qualifies, so none
        ' of the program's own forms with text boxes is taken for the input box; the reply goes
        ' into its first text box before OK.
        Ui.Answer(Function(f) f.GetType().Assembly IsNot GetType(Melvolio.frmMain).Assembly AndAlso
                      Ui.MessageText(f) Is Nothing AndAlso f.Controls.OfType(Of TextBox)().Any(),
                  Sub(f)
                      f.Controls.OfType(Of TextBox)().First().Text = text
                      Ui.ClickButton(f, "OK")
                  End Sub)
    End Sub

    ''' <summary>Opens a .hgz project through File > Open > .hgz with its description file.</summary>
    Friend Shared Sub OpenHgz(hgz As String, des As String)
        Ui.PickFile(hgz)
        ' A Nothing description cancels the second file dialog, so the project opens without a
        ' description file.
        If des Is Nothing Then CancelFile() Else Ui.PickFile(des)
        Ui.Run(Sub() Ui.Main.mnuFileOpenHgz.PerformClick())
    End Sub

    <Fact>
    Public Sub NewHgzPrefillsFromBbkDescription()
        Ui.Reset()
        ' Only the .bbk is copied, so new.hgz does not exist yet; the assert after the cancelled
        ' run relies on that.
        Dim dir = Folder("proj.bbk")
        Dim code As String = Nothing
        Ui.PickFile(Path.Combine(dir, "new.hgz"))
        Ui.PickFile(Path.Combine(dir, "proj.bbk"))
        ' The first run records the job code that the project dialog was filled with, then cancels
        ' the dialog.
        Ui.Answer(Of Melvolio.frmDataSet)(Sub(f)
                                               code = f.txtJobCode.Text
                                               f.cmdCancel.PerformClick()
                                           End Sub)
        Ui.Run(Sub() Ui.Main.mnuFileNewHgz.PerformClick())
        Assert.Equal("XY", code)
        ' A cancelled project dialog writes no header.
        Assert.False(File.Exists(Path.Combine(dir, "new.hgz")))
        ' The second run repeats the same picks but presses OK, so a header can be read from
        ' new.hgz.
        Ui.PickFile(Path.Combine(dir, "new.hgz"))
        Ui.PickFile(Path.Combine(dir, "proj.bbk"))
        Ui.Answer(Of Melvolio.frmDataSet)(Sub(f) f.cmdOkay.PerformClick())
        Ui.Run(Sub() Ui.Main.mnuFileNewHgz.PerformClick())
        ' Only the first line, the header, is checked; ReadAllLines throws if the OK run wrote no
        ' new.hgz.
        Dim head = File.ReadAllLines(Path.Combine(dir, "new.hgz"))(0)
        Assert.StartsWith("000010*XY*VERTOBS MDOT  MARYLAND DEPARTMENT", head)
    End Sub

    ''' <summary>Fills the reset form's required fields and presses OK.</summary>
    Private Shared Sub AnswerReset(newDesig As String)
        ' Every required field of the reset form gets a value before OK; only the new mark's
        ' designation varies, so the lines of a second run can be told apart in the file.
        Ui.Answer(Of Melvolio.frmRstGenInfo)(Sub(f)
                                                  f.cboState.Text = "MD"
                                                  f.txtAccession.Text = "L27345"
                                                  f.txtOrigDesignation.Text = "K 512"
                                                  f.txtOrigPID.Text = "AB1234"
                                                  f.txtOrigElev.Text = "112.34567"
                                                  f.txtYrSet.Text = "1998"
                                                  f.cboVDatum.Text = "88"
                                                  f.txtNewMkDesig.Text = newDesig
                                                  f.txtNewYrSet.Text = "2024"
                                                  f.cmdOkay.PerformClick()
                                              End Sub)
    End Sub

    <Fact>
    Public Sub NewHgz88WritesResetRecords()
        Ui.Reset()
        Dim dir = Folder()
        ' The folder starts empty, so the reset file is created by this job.
        Dim rst = Path.Combine(dir, "reset.hgz88")
        Ui.PickFile(rst)
        AnswerReset("K 512 RESET")
        Ui.Run(Sub() Ui.Main.mnuFileNewRst.PerformClick())
        ' The main window is usable again once the dialog is gone.
        Ui.Run(Sub() Assert.True(Ui.Main.Enabled))
        Assert.Contains("Done!", Ui.Messages)
        ' Characters 7 to 10 of each line hold the record code after the six-digit line number, so
        ' a line whose number is followed by "*10*" yields "*10*"; the file must hold exactly
        ' these six records in this order.
        Dim codes = File.ReadAllLines(rst).Select(Function(l) l.Substring(6, 4)).ToArray()
        Assert.Equal({"*MD*", "*10*", "*11*", "*90*", "*91*", "*92*"}, codes)
    End Sub

    <Fact>
    Public Sub OpenHgz88AddsRecordsFromItsDialog()
        Ui.Reset()
        Dim dir = Folder()
        Dim rst = Path.Combine(dir, "reset.hgz88")
        Ui.PickFile(rst)
        AnswerReset("K 512 RESET")
        Ui.Run(Sub() Ui.Main.mnuFileNewRst.PerformClick())
        ' The line count after the first run is the base that the second run is measured against.
        Dim before = File.ReadAllLines(rst).Length
        Ui.Reset()
        Ui.PickFile(rst)
        ' The answers for the open-reset job are queued in turn: the reset file, Cancel for the
        ' next file dialog, then Yes to adding observations.
        CancelFile()
        Ui.Press("Add new observations?", "Yes")
        AnswerReset("K 512 RESET 2")
        Ui.Run(Sub() Ui.Main.mnuFileOpenRst.PerformClick())
        Assert.Contains("Done!", Ui.Messages)
        Dim lines = File.ReadAllLines(rst)
        ' The added mark brings exactly three more lines, and one of them carries the new
        ' designation.
        Assert.Equal(before + 3, lines.Length)
        Assert.Contains(lines, Function(l) l.Contains("K 512 RESET 2"))
        ' Closing the dialog with its window button adds nothing, though OK ended it last time.
        Ui.Reset()
        Ui.PickFile(rst)
        CancelFile()
        Ui.Press("Add new observations?", "Yes")
        ' Closing the form directly rather than through OK must leave the file as the OK run left
        ' it, and must show no Done!.
        Ui.Answer(Of Melvolio.frmRstGenInfo)(Sub(f) f.Close())
        Ui.Run(Sub() Ui.Main.mnuFileOpenRst.PerformClick())
        Assert.DoesNotContain("Done!", Ui.Messages)
        Assert.Equal(lines.Length, File.ReadAllLines(rst).Length)
    End Sub

    <Fact>
    Public Sub ImportNormalLvlLandsInItsPart()
        Ui.Reset()
        Dim dir = Folder("twopart.hgz", "sample1.lvl")
        Dim hgz = Path.Combine(dir, "twopart.hgz")
        OpenHgz(hgz, Nothing)
        Ui.Reset()
        Ui.PickFile(Path.Combine(dir, "sample1.lvl"))
        ' The input box is answered with part 1, which lies before the part 2 header in
        ' twopart.hgz.
        Reply("1")
        Ui.Run(Sub() Ui.Main.mnuImportNormalLvl.PerformClick())
        Assert.Contains("Processing Complete!", Ui.Messages)
        ' Blank lines are dropped first, so every index below counts only records.
        Dim lines = File.ReadAllLines(hgz).Where(Function(l) l.Trim() <> "").ToList()
        ' Part 2 begins at the first *10* record whose characters 19 to 22 are "   2", the part
        ' number right-aligned in four places.
        Dim part2 = lines.FindIndex(Function(l) l.Substring(6, 4) = "*10*" AndAlso l.Substring(18, 4) = "   2")
        ' Each *40* line keeps its index and every other line maps to -1, which the Where drops;
        ' setups at indexes 3, 7 and 15 give {3, 7, 15}.
        Dim setups = lines.Select(Function(l, i) If(l.Substring(6, 4) = "*40*", i, -1)).Where(Function(i) i >= 0).ToList()
        ' The new setup goes into part 1, before part 2 begins; one end line, the last, keeps the
        ' job code, and the lines are numbered 000010, 000020, ... throughout.
        Assert.Equal(3, setups.Count)
        Assert.True(setups(1) < part2, String.Join(vbLf, lines))
        Assert.EndsWith("*AB*", lines.Last())
        Assert.Single(lines, Function(l) l.Substring(6).Trim() = "*AB*")
        ' Expected numbers come from each line's position: index 0 gives 10 formatted "000010",
        ' and index 11 gives "000120".
        Assert.Equal(lines.Select(Function(l, i) ((i + 1) * 10).ToString("000000")), lines.Select(Function(l) l.Substring(0, 6)))
    End Sub

    <Fact>
    Public Sub ImportNormalLvlStartsANewPart()
        Ui.Reset()
        Dim dir = Folder("twopart.hgz", "sample1.lvl")
        Dim hgz = Path.Combine(dir, "twopart.hgz")
        OpenHgz(hgz, Nothing)
        Ui.Reset()
        Ui.PickFile(Path.Combine(dir, "sample1.lvl"))
        ' The input box gets 3, and the line dialog below is given part 3; the assert after the
        ' import looks for a *10* header of part 3.
        Reply("3")
        Ui.Answer(Of Melvolio.frmLineInfo)(Sub(f)
                                                ' Shown, edited, then active again after a switch to another window.
                                                Dim activate = GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance)
                                                activate.Invoke(f, {EventArgs.Empty})
                                                f.txtChief.Text = "XYZ"
                                                activate.Invoke(f, {EventArgs.Empty})
                                                f.txtPart.Text = "3"
                                                f.cmdOkay.PerformClick()
                                            End Sub)
        Ui.Run(Sub() Ui.Main.mnuImportNormalLvl.PerformClick())
        Assert.Contains("Processing Complete!", Ui.Messages)
        ' Characters 19 to 22 hold the part number; trimming lets any padding of 3 match.
        Assert.Contains(File.ReadAllLines(hgz), Function(l) l.Substring(6, 4) = "*10*" AndAlso l.Substring(18, 4).Trim() = "3")
        ' Start and end dates are those of the B records (15 March 2024), not today; the edit stays.
        Assert.Contains(File.ReadAllLines(hgz), Function(l) l.Substring(6, 4) = "*10*" AndAlso l.Substring(23, 16) = "2024031520240315" AndAlso l.Substring(53, 3) = "XYZ")
        ' The line dialog is gone and the main window is usable again.
        Ui.Run(Sub() Assert.True(Ui.Main.Enabled))
    End Sub

    ''' <summary>Runs a print job, pressing OK in its print dialog, and hands back the text of the PDF that the default (cups-pdf) printer made.</summary>
    Friend Shared Function Printed(job As Action, Optional pages As Boolean = True) As String
        ' The home folder is the sixth colon-separated field of the current user's /etc/passwd
        ' line; First throws if the user has no line there.
        Dim home = File.ReadAllLines("/etc/passwd").Select(Function(l) l.Split(":"c)).First(Function(f) f(0) = Environment.UserName)(5)
        Dim pdfDir = Path.Combine(home, "PDF")
        Directory.CreateDirectory(pdfDir)
        ' PDFs already present are remembered, so only a file made by this print job is read.
        Dim before = Directory.GetFiles(pdfDir, "*.pdf")
        ' The print dialog is matched by its framework type name and the title Print, then OK is
        ' pressed.
        Ui.Answer(Function(f) f.GetType().FullName = "System.Windows.Forms.CommonDialog+DialogForm" AndAlso f.Text = "Print",
                  Sub(f) Ui.ClickButton(f, "OK"))
        Ui.Run(job)
        ' Jobs that print without this page-count message, such as the plot's print view below,
        ' pass pages as False.
        If pages Then Assert.Contains("1 Pages sent to printer", Ui.Messages)
        ' Polls up to 60 times at half-second steps, about 30 seconds in all.
        For i = 1 To 60
            Dim made = Directory.GetFiles(pdfDir, "*.pdf").Except(before).ToList()
            If made.Count > 0 Then
                Threading.Thread.Sleep(500)
                ' Once a new PDF appears, half a second more passes before pdftotext reads it; its
                ' "-" argument sends the text to standard output, which is read whole before
                ' waiting for exit, and the quotes keep a path with spaces as one argument.
                Dim p = Process.Start(New ProcessStartInfo("pdftotext", """" & made(0) & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                Dim text = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                Return text
            End If
            Threading.Thread.Sleep(500)
        Next
        ' Reached only when none of the 60 polls found a new PDF.
        Throw New Exception("no PDF came out of the printer")
    End Function

    <Fact>
    Public Sub PrintAdjBmsPrintsTheBmsFile()
        Ui.Reset()
        Dim dir = Folder("twopart.hgz")
        OpenHgz(Path.Combine(dir, "twopart.hgz"), Nothing)
        ' The .bms file is written after the open, beside the project and under its base name,
        ' with a known line that the printout must contain.
        File.WriteAllText(Path.Combine(dir, "twopart.bms"), "ADJUSTED BENCH MARKS LIST" & vbCrLf)
        Ui.Reset()
        Assert.Contains("ADJUSTED BENCH MARKS LIST", Printed(Sub() Ui.Main.mnuPrintAdjBms.PerformClick()))
    End Sub

    <Fact>
    Public Sub PrintResetReportPrintsTheRptOfTheResetFile()
        Ui.Reset()
        Dim dir = Folder()
        ' Here the reset file itself is the project; the .rpt written after it shares its base
        ' name proj.
        Ui.PickFile(Path.Combine(dir, "proj.hgz88"))
        AnswerReset("K 512 RESET")
        Ui.Run(Sub() Ui.Main.mnuFileNewRst.PerformClick())
        File.WriteAllText(Path.Combine(dir, "proj.rpt"), "RESET REPORT OF PROJ" & vbCrLf)
        Ui.Reset()
        Assert.Contains("RESET REPORT OF PROJ", Printed(Sub() Ui.Main.mnuPrintRstRpt.PerformClick()))
    End Sub

    <Fact>
    Public Sub PrintCheckListPrintsItsList()
        Ui.Reset()
        Dim text = Printed(Sub() Ui.Main.mnuPrintChkLst.PerformClick())
        ' No file is picked; the check list only has to print more than 100 characters of text.
        Assert.True(text.Trim().Length > 100, text)
    End Sub

    <Fact>
    Public Sub PrintLvlPrintsTheChosenFile()
        Ui.Reset()
        Dim dir = Folder("sample1.lvl")
        Ui.PickFile(Path.Combine(dir, "sample1.lvl"))
        ' Only the .lvl is picked, and no project is opened for this job.
        Assert.Contains("245 471503", Printed(Sub() Ui.Main.mnuPrintLvl.PerformClick()))
    End Sub

    <Fact>
    Public Sub RiverCrossingFindsTheJobCodeOfAProjectWithoutDescription()
        Ui.Reset()
        Dim dir = Folder("twopart.hgz", "sample1.lvl")
        OpenHgz(Path.Combine(dir, "twopart.hgz"), Nothing)
        Ui.Reset()
        Reply("1")
        ' Only one .lvl is picked, so the count of chosen files cannot pass.
        Ui.PickFile(Path.Combine(dir, "sample1.lvl"))
        Ui.Run(Sub() Ui.Main.mnuImportRiverLvl.PerformClick())
        ' The job code is found in the end line, so the job goes on to count the chosen files.
        Assert.Contains(Ui.Messages, Function(m) m.Contains("Two files required!"))
        Assert.DoesNotContain(Ui.Messages, Function(m) m.Contains("Job code not found"))
    End Sub

    <Fact>
    Public Sub SortChronologicallyPutsSetupsInDateOrder()
        Ui.Reset()
        Dim dir = Folder("unsorted.hgz")
        Dim hgz = Path.Combine(dir, "unsorted.hgz")
        OpenHgz(hgz, Nothing)
        Ui.Reset()
        Ui.Run(Sub() Ui.Main.mnuSortFile.PerformClick())
        Assert.Contains("Sorting complete!", Ui.Messages)
        ' The Length guard keeps Substring(10, 6) from throwing on short lines; those six
        ' characters follow the *40* code.
        Dim dates = File.ReadAllLines(hgz).Where(Function(l) l.Length > 16 AndAlso l.Substring(6, 4) = "*40*").Select(Function(l) l.Substring(10, 6))
        Assert.Equal({"240315", "240316"}, dates)
    End Sub

    <Fact>
    Public Sub DeleteErrorFilesDeletesThoseOfTheOpenProject()
        Ui.Reset()
        Dim dir = Folder("twopart.hgz")
        OpenHgz(Path.Combine(dir, "twopart.hgz"), Nothing)
        ' Two error files are made, so that deleting all of them, not just one, is checked.
        File.WriteAllText(Path.Combine(dir, "a.err"), "x")
        File.WriteAllText(Path.Combine(dir, "b.err"), "x")
        Ui.Reset()
        Ui.Run(Sub() Ui.Main.mnuDeleteErrFiles.PerformClick())
        Assert.Contains("Error files deleted.", Ui.Messages)
        ' The *.err pattern catches any error file left in the project folder.
        Assert.Empty(Directory.GetFiles(dir, "*.err"))
    End Sub

    <Fact>
    Public Sub ListBySsnAndByDesignationToggleTheSavedSetting()
        Ui.Reset()
        Ui.Run(Sub()
                   ' Unchecking first makes the click always turn the item on, whatever the saved
                   ' setting was before.
                   Ui.Main.mnuBySSN.Checked = False
                   Ui.Main.mnuBySSN.PerformClick()
                   Assert.True(Ui.Main.mnuBySSN.Checked)
                   Assert.False(Ui.Main.mnuByDesig.Checked)
                   ' The setting is stored as the text "True" or "False"; choosing by designation
                   ' flips it to False and checks that item.
                   Assert.Equal("True", GetSetting("Melvolio", "Settings", "ListbySSN"))
                   Ui.Main.mnuByDesig.PerformClick()
                   Assert.True(Ui.Main.mnuByDesig.Checked)
                   Assert.Equal("False", GetSetting("Melvolio", "Settings", "ListbySSN"))
               End Sub)
    End Sub

    <Fact>
    Public Sub ChangeTimeoutSavesTheNewTime()
        Ui.Reset()
        Reply("45")
        Ui.Run(Sub() Ui.Main.mnuChgTimeout.PerformClick())
        Assert.Contains("Timeout changed.", Ui.Messages)
        Assert.Equal("45", GetSetting("Melvolio", "Settings", "Timeout"))
        ' Besides the saved setting, the program's timeout variable must hold 45 at once.
        Assert.Equal(45, Melvolio.modIntData.gblTimeOut)
    End Sub

    ''' <summary>Presses a mouse button on the plot over the given point, as the plot's own mouse handler sees it.</summary>
    Private Shared Sub MouseOnPoint(plot As Melvolio.frmPlotTrans, pt As Short, button As MouseButtons)
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
        ' The plot's North and East arrays are private, so they are read by reflection and indexed
        ' by point number.
        Dim north = DirectCast(GetType(Melvolio.frmPlotTrans).GetField("North", flags).GetValue(plot), Double())
        Dim east = DirectCast(GetType(Melvolio.frmPlotTrans).GetField("East", flags).GetValue(plot), Double())
        ' args(2) and args(3) start at 0 and are read after the call as the screen X and Y; a
        ' reflected call writes ByRef results back into this array.
        Dim args = New Object() {north(pt), east(pt), 0, 0}
        GetType(Melvolio.frmPlotTrans).GetMethod("UTMToScrXY", flags).Invoke(plot, args)
        ' Control.OnMouseDown is protected, so it is invoked by reflection with a single click and
        ' no wheel delta at the mapped spot.
        GetType(Control).GetMethod("OnMouseDown", flags).Invoke(plot, {New MouseEventArgs(button, 1, CInt(args(2)), CInt(args(3)), 0)})
    End Sub

    ''' <summary>Clicks a drop-down item as a mouse click does: its menu raises ItemClicked.</summary>
    Friend Shared Sub ItemClicked(item As ToolStripItem)
        ' OnItemClicked is protected on ToolStrip, so it is invoked by reflection on the item's
        ' owner, which must not be Nothing.
        GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item.Owner, {New ToolStripItemClickedEventArgs(item)})
    End Sub

    <Fact>
    Public Sub PlotShowsThePointsWithGppcInversePointDataAndPrint()
        Ui.Reset()
        ' Zones.txt is copied with the project because SupportFilePath is pointed at this folder
        ' for the oblique Mercator zone further down.
        Dim dir = Folder("sample.hgz", "sample.des", "Zones.txt")
        OpenHgz(Path.Combine(dir, "sample.hgz"), Path.Combine(dir, "sample.des"))
        Ui.Reset()
        Ui.Run(Sub()
                   Ui.Main.mnuPlot.PerformClick()
                   Dim plot = Melvolio.My.MyProject.Forms.frmPlotTrans
                   Assert.True(plot.Visible, "plot: " & String.Join("/", Ui.Messages))
                   plot.Refresh()
                   Application.DoEvents()
                   ' Right click on point 2, then the point menu's items.
                   MouseOnPoint(plot, 2, MouseButtons.Right)
                   ItemClicked(plot.mnuPtData)
                   MouseOnPoint(plot, 2, MouseButtons.Right)
                   ItemClicked(plot.Inverse)
                   MouseOnPoint(plot, 3, MouseButtons.Left)
                   MouseOnPoint(plot, 1, MouseButtons.Right)
                   ItemClicked(plot.GPPC)
                   Assert.True(Melvolio.My.MyProject.Forms.frmGPPC.Visible, "gppc: " & String.Join("/", Ui.Messages))
                   Assert.Equal("0001", Melvolio.My.MyProject.Forms.frmGPPC.cboSource.Text)
                   Dim gppc = Melvolio.My.MyProject.Forms.frmGPPC
                   ' The Tab that the plot sends (lost on the test's display) leaves the point number:
                   ' point 1, 39-05-12 N 076-52-30 W, on the saved zone, Maryland 1900 (Lambert, GRS 80).
                   gppc.SelectNextControl(gppc.cboSource, True, True, True, True)
                   Assert.Equal({"157,634.585", "410,814.606"}, {gppc.txtNorth.Text, gppc.txtEast.Text})
                   ' A latitude with a leading minus, saved to a new point, is stored as southern.
                   gppc.cboDestination.Text = "0099"
                   gppc.txtLatitude.Text = "-12-34-56.00000"
                   gppc.cmdSave.PerformClick()
                   Dim intAns As Short = 1
                   Melvolio.modWriteDesc.ReadRecord(Melvolio.modWriteDesc.DesFile, intAns, 99)
                   ' The minus is dropped from the stored latitude and carried by Hemi1 instead.
                   Assert.Equal({"0", "123456.00000", "S"}, {intAns.ToString(), Trim(Melvolio.modWriteDesc.Desc.Latitude), Melvolio.modWriteDesc.Desc.Hemi1})
                   ' An oblique Mercator zone of Zones.txt (Alaska 5001 moved 10 degrees east: longitude origin
                   ' 91.51383956 at column 109) gives the grid of 5001's centre for the moved centre, and back
                   ' to it (to the 0.00002" the grid's millimetres round off).
                   Dim keep = Melvolio.SupportFilePath
                   ' SupportFilePath gets the test folder with a slash appended; Finally restores
                   ' both it and the original zone, even if a click throws, so later steps and
                   ' tests see the saved zone.
                   Melvolio.SupportFilePath = dir & "/"
                   Dim grid As String(), zone = gppc.cboSPCZone.Text
                   Try
                       gppc.cboSPCZone.Text = "XX    9901"
                       gppc.txtLatitude.Text = "57-00-00.00000"
                       gppc.txtLongitude.Text = "123-40-00.00000"
                       gppc.btnGPPC.PerformClick()
                       grid = {gppc.txtNorth.Text, gppc.txtEast.Text}
                       ' The grid just computed is converted back, so the second assert compares
                       ' the result with the latitude and longitude typed in.
                       gppc.btnPCGP.PerformClick()
                   Finally
                       Melvolio.SupportFilePath = keep
                       gppc.cboSPCZone.Text = zone
                   End Try
                   Assert.Equal({"575,097.689", "818,676.734"}, grid)
                   Assert.Equal({"57-00-00.00000", "123-39-59.99998"}, {gppc.txtLatitude.Text, gppc.txtLongitude.Text})
               End Sub)
        ' These messages are checked only after the form work: the point data text starts with the
        ' point number and designation, and one message mentions Meters.
        Assert.Contains(Ui.Messages, Function(m) m.StartsWith("Pt# 2" & vbCrLf & "Desig L 512"))
        Assert.Contains(Ui.Messages, Function(m) m.Contains("Meters"))
        Ui.Reset()
        ' The plot's print view sends no page-count message, so pages is False.
        Dim text = Printed(Sub() Melvolio.My.MyProject.Forms.frmPlotTrans.mnuPrintView.PerformClick(), False)
        Ui.Run(Sub()
                   Melvolio.My.MyProject.Forms.frmGPPC.Close()
                   Melvolio.My.MyProject.Forms.frmPlotTrans.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub OpenHgzLoadsTheProjectAndEnablesTheJobs()
        Ui.Reset()
        Dim dir = Folder("sample.hgz", "sample.des")
        Dim hgz = Path.Combine(dir, "sample.hgz")
        OpenHgz(hgz, Path.Combine(dir, "sample.des"))
        ' The message list is the failure text, so any prompt raised during the open becomes
        ' visible.
        Assert.True(Ui.Messages.Count = 0, String.Join("/", Ui.Messages))
        Ui.Run(Sub()
                   Assert.EndsWith(hgz, Ui.Main.Text)
                   Assert.True(Ui.Main.mnuCreate.Enabled)
                   Assert.True(Ui.Main.mnuPrint.Enabled)
                   Assert.Equal("AB", Melvolio.My.MyProject.Forms.frmDataSet.txtJobCode.Text)
               End Sub)
        ' Opening must leave the project file, character for character, as the copy in the data
        ' folder.
        Assert.Equal(File.ReadAllText(Path.Combine(Ui.AppDir, "data", "sample", "sample.hgz")), File.ReadAllText(hgz))
    End Sub

    <Fact>
    Public Sub AboutShowsSystemInfoRegistryAndClearsIt()
        Ui.Reset()
        ' The Yes is meant for the prompt that the Clear Registry button raises further down.
        Ui.Press("This will clear window locations", "Yes")
        Ui.Run(Sub()
                   Ui.Main.mnuHelpAbout.PerformClick()
                   Dim about = Melvolio.My.MyProject.Forms.frmAbout
                   Assert.True(about.Visible)
                   Assert.Equal("About Melvolio", about.Text)
                   about.cmdSysInfo.PerformClick()
                   ' The system information window is the last frmEdit in OpenForms; Last throws
                   ' if none opened.
                   Dim info = Application.OpenForms.OfType(Of Melvolio.frmEdit)().Last()
                   Assert.StartsWith("Computer Information:", info.txtEdit.Text)
                   info.Close()
                   about.btnRegistry.PerformClick()
                   ' A second click, with the tree still open, shows the keys once under one root.
                   about.btnRegistry.PerformClick()
                   Dim tree = Melvolio.My.MyProject.Forms.frmTreeView
                   Assert.Equal(1, tree.TreeView1.Nodes.Count)
                   Assert.Equal(1, tree.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode)().Count(Function(n) n.Text.ToLower() = "settings"))
                   Assert.True(tree.Visible)
                   Assert.Contains(tree.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode)(), Function(n) n.Text.ToLower() = "settings")
                   tree.Close()
                   about.btnClearReg.PerformClick()
                   Assert.Equal("Done!", Melvolio.My.MyProject.Forms.dlgSplashMsg.lblMsg.Text)
                   Assert.True(Melvolio.My.MyProject.Forms.dlgSplashMsg.Visible)
                   ' After clearing, the program's whole settings key under the current user must
                   ' be gone.
                   Assert.Null(Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\VB and VBA Program Settings\Melvolio"))
                   Melvolio.My.MyProject.Forms.dlgSplashMsg.Close()
                   about.Close()
               End Sub)
        ' The clear removed Registered along with every other setting, so it is written back as Y
        ' once the test ends.
        SaveSetting("Melvolio", "Settings", "Registered", "Y")
    End Sub

    <Fact>
    Public Sub RiverCrossingImportAddsTheCrossingRecords()
        ' Copies the two sides under the given extension, without the lines that start with
        ' strDrop, into a new project folder and imports them as part 1; gives back the folder.
        Dim import = Function(ext As String, strDrop As String)
                         Ui.Reset()
                         Dim d = Folder("sample.hgz", "sample.des")
                         For Each f In {"241215-1a", "241215-1b"}
                             File.Copy(Path.Combine(Ui.AppDir, "data", "river", f & ".lvl"), Path.Combine(d, f & ext))
                             ' An empty strDrop keeps the copies whole; otherwise every line
                             ' starting with it is left out, and the copy is rewritten in place.
                             If strDrop <> "" Then File.WriteAllLines(Path.Combine(d, f & ext), File.ReadAllLines(Path.Combine(d, f & ext)).Where(Function(l) Not l.StartsWith(strDrop)))
                         Next
                         OpenHgz(Path.Combine(d, "sample.hgz"), Path.Combine(d, "sample.des"))
                         Ui.Reset()
                         Reply("1")
                         ' After the input box gets part 1, the line dialog is accepted as filled.
                         Ui.Answer(Of Melvolio.frmLineInfo)(Sub(f) f.cmdOkay.PerformClick())
                         ' Both paths go into one pick, each in double quotes and separated by a
                         ' space.
                         Ui.PickFile("""" & Path.Combine(d, "241215-1a" & ext) & """ """ & Path.Combine(d, "241215-1b" & ext) & """")
                         Ui.Run(Sub() Ui.Main.mnuImportRiverLvl.PerformClick())
                         Return d
                     End Function
        Dim dir = import(".lvl", "")
        Assert.Contains("Done!", Ui.Messages)
        Dim hgz = Path.Combine(dir, "sample.hgz")
        ' Side A's mark 1 to side B's mark 2: times, mean distance and the mean of the forward and
        ' backward differences; the end line stays last.
        Dim lines = File.ReadAllLines(hgz).Where(Function(l) l.Trim() <> "").Select(Function(l) l.Substring(6))
        ' Substring(6) cuts the line number off each record and Skip(Count - 4) keeps the last
        ' four; Space(25) stands for the blank columns inside the *42* record.
        Assert.Equal({"*40*241215", "*42*24121500010002Q09000900" & Space(25) & "KM5.345MT-2.99767", "*43*241215000100020900", "*AB*"}, lines.Skip(lines.Count - 4))
        ' Upper-case extensions: the report goes beside the input, which stays whole.
        Dim dir2 = import(".LVL", "")
        Assert.Contains("Done!", Ui.Messages)
        ' The input still begins with its first line, so the report did not replace it; the report
        ' takes side A's base name plus rx and .rpt.
        Assert.StartsWith("I 245", File.ReadAllText(Path.Combine(dir2, "241215-1a.LVL")))
        Assert.StartsWith("River crossing", File.ReadAllText(Path.Combine(dir2, "241215-1arx.rpt")))
        Assert.Contains("*42*24121500010002Q09000900", File.ReadAllText(Path.Combine(dir2, "sample.hgz")))
        ' Side A was observed in seven sets, so its eighth set has no angles: the import stops there.
        Dim dir3 = import(".lvl", "Z A FS 3.00000 08")
        Assert.Contains(Ui.Messages, Function(m) m.Contains("Zenith angle to lower target"))
        Assert.DoesNotContain("Done!", Ui.Messages)
        ' An import that stops writes no *42* record into the project.
        Assert.DoesNotContain("*42*241215", File.ReadAllText(Path.Combine(dir3, "sample.hgz")))
    End Sub
End Class
