''' <summary>Translate and Check menu jobs, run through their menu items on raw files in data/trans.</summary>
Public Class TranslateCheckTests
    ''' <summary>Copies data/trans and the sample project to a fresh folder and hands it back.</summary>
    Private Function NewDir() As String
        ' Each call builds its own folder named "trans" plus the first 8 hex digits of a new GUID,
        ' so files written by one test are never seen by another.
        Dim dir = Path.Combine(Path.GetTempPath(), "trans" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(dir)
        ' Both data folders are flattened into the one folder; File.Copy is called without
        ' overwrite, so a file name present in both trans and sample would throw here.
        For Each sub1 In {"trans", "sample"}
            For Each f In Directory.GetFiles(Path.Combine(Ui.AppDir, "data", sub1))
                File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
            Next
        Next
        ' Ui.Reset runs after the copies exist and before the test queues any picks or answers.
        Ui.Reset()
        Return dir
    End Function

    ''' <summary>Opens a copied project and its .des file through File > Open.</summary>
    Private Sub OpenProject(dir As String, Optional name As String = "sample.hgz")
        ' Both paths are handed to Ui before the menu click, project first and then its .des,
        ' whose name comes from swapping the extension (long.hgz gives long.des).
        Ui.PickFile(Path.Combine(dir, name))
        Ui.PickFile(Path.Combine(dir, Path.ChangeExtension(name, ".des")))
        Ui.Run(Sub() Ui.Main.mnuFileOpenHgz.PerformClick())
        ' Any message raised while opening fails the test, and the messages joined by " / " become
        ' the failure text.
        Assert.True(Ui.Messages.Count = 0, String.Join(" / ", Ui.Messages))
    End Sub

    ''' <summary>Answers the .lvl defaults dialog with stadia 100 F, order 1, class 2, zone R, Celsius and any rod-2 code given.</summary>
    Private Sub AnswerDefaults(Optional rod2Code As String = Nothing)
        ' The handler is registered for the dialog type before any menu runs. Nothing leaves the
        ' rod-2 box as the dialog fills it, while an empty string clears it, as
        ' DigiloopDsJoinsItsThreeFiles relies on.
        Ui.Answer(Of Melvolio.dlglvldefaults)(Sub(f)
                                                  If rod2Code IsNot Nothing Then f.txtRod2Code.Text = rod2Code
                                                  f.txtStadiaF.Text = "100"
                                                  f.cboStadiaCode.Text = "F"
                                                  f.txtOrder.Text = "1"
                                                  f.txtClass.Text = "2"
                                                  f.cboTimeZone.Text = "R"
                                                  f.cboTempScale.Text = "C"
                                                  ' Units and collimation-applied are set here as
                                                  ' well, to CM and Y.
                                                  f.cboUnits.Text = "CM"
                                                  f.cboColApp.Text = "Y"
                                                  ' OK is pressed only after every field has been
                                                  ' filled.
                                                  f.OKButton.PerformClick()
                                              End Sub)
    End Sub

    ''' <summary>Types the answer into the next input box (a form with one text box) and presses OK.</summary>
    Private Sub AnswerInput(text As String)
        ' The filter skips any form that carries message text and any form whose control tree
        ' holds more or fewer than one TextBox, so message boxes and the defaults dialog are not
        ' matched.
        Ui.Answer(Function(f) Ui.MessageText(f) Is Nothing AndAlso TextBoxes(f).Count = 1,
                  Sub(f)
                      TextBoxes(f)(0).Text = text
                      ' The button is found by its caption "OK" through Ui.ClickButton.
                      Ui.ClickButton(f, "OK")
                  End Sub)
    End Sub

    ''' <summary>
    ''' Walks the whole control tree depth first, so boxes inside panels or group boxes are found,
    ''' and a control is listed before any boxes nested inside it.
    ''' </summary>
    Private Function TextBoxes(c As Control) As List(Of TextBox)
        Dim found As New List(Of TextBox)
        For Each x As Control In c.Controls
            If TypeOf x Is TextBox Then found.Add(DirectCast(x, TextBox))
            ' The recursion runs for every child, not only containers; a leaf returns an empty
            ' list.
            found.AddRange(TextBoxes(x))
        Next
        Return found
    End Function

    ''' <summary>Runs a translator's menu item on a raw file of data/trans with the project open.</summary>
    Private Function Translate(item As Func(Of ToolStripMenuItem), raw As String, ParamArray inputs() As String) As String
        ' Each call gets a fresh folder and open project, queues the raw file, the defaults answer
        ' and then each input in the given order, and only then clicks the item.
        Dim dir = NewDir()
        OpenProject(dir)
        Ui.PickFile(Path.Combine(dir, raw))
        AnswerDefaults()
        For Each answer1 In inputs
            AnswerInput(answer1)
        Next
        ' The item is a Func so the menu item is looked up only inside the Ui.Run callback.
        Ui.Run(Sub() item().PerformClick())
        ' The returned path is the raw name with .lvl in the same folder (tds.raw gives tds.lvl);
        ' its existence is checked later by Records.
        Return Path.Combine(dir, Path.GetFileNameWithoutExtension(raw) & ".lvl")
    End Function

    ''' <summary>The lines of a written file that start with the record letter.</summary>
    Private Function Records(file1 As String, letter As String) As List(Of String)
        ' If the file is absent, the failure text adds the Ui messages and the LastErrProc and
        ' LastErrMsg values saved under Melvolio/ErrorInfo.
        Assert.True(File.Exists(file1), file1 & " missing: " & String.Join(" / ", Ui.Messages) & GetSetting("Melvolio", "ErrorInfo", "LastErrProc") & GetSetting("Melvolio", "ErrorInfo", "LastErrMsg"))
        ' Matching lines keep their file order, so index 0 is the first such record.
        Return File.ReadAllLines(file1).Where(Function(l) l.StartsWith(letter)).ToList()
    End Function

    <Fact>
    Public Sub LeicaXmlWritesYymmddDates()
        ' Its instrument, 338120, is inst.dat's last line.
        Dim dir = NewDir()
        ' No project is opened here; only the XML file and the defaults answer are queued.
        Ui.PickFile(Path.Combine(dir, "leica.xml"))
        AnswerDefaults()
        Ui.Run(Sub() Ui.Main.mnuTransXML.PerformClick())
        Dim lvl = Path.Combine(dir, "leica.lvl")
        ' Mid counts from 1, so this reads columns 21 to 26 of the first C record and the next
        ' line columns 57 to 62 of the first B record, both as yymmdd.
        Assert.Equal("240315", Mid(Records(lvl, "C")(0), 21, 6))
        Assert.Equal("240315", Mid(Records(lvl, "B")(0), 57, 6))
        ' The instrument number sits in columns 7 to 14 and is trimmed before comparing.
        Assert.Equal("338120", Trim(Mid(Records(lvl, "I")(0), 7, 8)))
        Assert.Equal("B JDS", Left(Records(lvl, "B")(0), 5))
        Assert.Single(Records(lvl, "S"))
        ' Columns 3 to 6 of the single E record hold the count right-aligned, so 2 reads "   2".
        Assert.Equal("   2", Mid(Records(lvl, "E").Single(), 3, 4))
    End Sub

    <Fact>
    Public Sub UnixToDosGoesOnAfterARefusedFile()
        Dim dir = NewDir()
        ' The text file has LF line ends only.
        File.WriteAllText(Path.Combine(dir, "a.txt"), "one" & vbLf & "two" & vbLf)
        ' Two files picked: the project's .des (refused) first, then a Unix text file.
        Ui.PickFile("""" & Path.Combine(dir, "sample.des") & """ """ & Path.Combine(dir, "a.txt") & """")
        Ui.Run(Sub() Ui.Main.mnuUnixToDos.PerformClick())
        ' The count is 1 because only a.txt is converted; the refused .des is not counted.
        Assert.Contains("1 file(s) converted to DOS.", Ui.Messages)
        ' Each LF must have become CRLF.
        Assert.Equal("one" & vbCrLf & "two" & vbCrLf, File.ReadAllText(Path.Combine(dir, "a.txt")))
    End Sub

    <Fact>
    Public Sub CheckLvlShowsItsErrorList()
        Dim dir = NewDir()
        OpenProject(dir)
        ' A wind code of 7 in the first B record is out of range.
        Dim lvl = Path.Combine(dir, "sample1.lvl")
        Dim lines = File.ReadAllLines(lvl)
        Dim i = Array.FindIndex(lines, Function(l) l.StartsWith("B"))
        ' Left keeps columns 1 to 47, "7" lands in column 48 and Mid(49) appends the rest, so
        ' exactly one character changes and the line length stays the same.
        lines(i) = Left(lines(i), 47) & "7" & Mid(lines(i), 49)
        File.WriteAllLines(lvl, lines)
        ' Ui is reset again so the pick below is the only one queued for the check.
        Ui.Reset()
        Ui.PickFile(lvl)
        Ui.Run(Sub() Ui.Main.mnuChkLvl.PerformClick())
        ' The error file is named from the base name plus "_lvl.err".
        Dim errText = File.ReadAllText(Path.Combine(dir, "sample1_lvl.err"))
        Assert.Contains("ind", errText)
        Ui.Run(Sub()
                   ' Exactly one visible frmEdit titled "Errors and Warnings" must be open; if
                   ' not, the Ui messages are shown.
                   Dim shown = Application.OpenForms.OfType(Of Melvolio.frmEdit)().Where(Function(f) f.Visible AndAlso f.Text = "Errors and Warnings").ToList()
                   Assert.True(shown.Count = 1, String.Join("/", Ui.Messages))
                   Assert.Contains("ind", shown(0).txtEdit.Text)
                   ' The list is closed so the second run below starts without it.
                   shown(0).Close()
               End Sub)
        ' Cut after its last S record (no E yet), the file is still checked and its list shown.
        File.WriteAllLines(lvl, lines.Take(Array.FindLastIndex(lines, Function(l) l.StartsWith("S")) + 1))
        Ui.Reset()
        Ui.PickFile(lvl)
        Ui.Run(Sub() Ui.Main.mnuChkLvl.PerformClick())
        ' Only a message ending in " Warnings found." is required here, not an exact count.
        Assert.True(Ui.Messages.Any(Function(m) m.EndsWith(" Warnings found.")), String.Join("/", Ui.Messages))
        ' The last matching form in OpenForms is closed.
        Ui.Run(Sub() Application.OpenForms.OfType(Of Melvolio.frmEdit)().Last(Function(f) f.Text = "Errors and Warnings").Close())
    End Sub

    <Fact>
    Public Sub HgzToBlue6KeepsTheProjectsLongDesignation()
        ' long.des gives mark 0001 a 26-character designation; long.hgz holds its first 25.
        Dim dir = NewDir()
        ' long.hgz is opened together with long.des.
        OpenProject(dir, "long.hgz")
        Ui.Run(Sub() Ui.Main.mnuHgzToB6.PerformClick())
        Dim b6 = File.ReadAllText(Path.Combine(dir, "long.r6in"))
        ' The output has LF line ends with no CR at all.
        Assert.DoesNotContain(vbCr, b6)
        ' Splitting on LF, Single requires exactly one record starting with "30*AB12340001".
        Dim rec30 = b6.Split(CChar(vbLf)).Where(Function(l) l.StartsWith("30*AB12340001")).Single()
        ' Columns 30 to 79 must hold the full 26 characters, "K 512 1998 RESET NORTHWEST", not the
        ' 25 kept in long.hgz.
        Assert.Equal("K 512 1998 RESET NORTHWEST", Trim(Mid(rec30, 30, 50)))
    End Sub

    <Fact>
    Public Sub HgfToLvlSumsTheB5SectionHeightDifference()
        Dim dir = NewDir()
        OpenProject(dir)
        ' The folder is saved as the LastDirectory setting before the command runs.
        SaveSetting("Melvolio", "Settings", "LastDirectory", dir)
        Ui.PickFile(Path.Combine(dir, "b5.hgf"))
        AnswerDefaults()
        Ui.Run(Sub() Ui.Main.mnuHgfToLvl.PerformClick())
        Dim lvl = Path.Combine(dir, "b5.lvl")
        ' The E value below is read from columns 66 to 75 with Val: 0.3124 + 0.1000 gives 0.4124,
        ' compared to 4 decimal places.
        Assert.Equal(2, Records(lvl, "S").Count)
        ' (1.5234 - 1.2110) + (1.4000 - 1.3000)
        Assert.Equal(0.4124, Val(Mid(Records(lvl, "E").Single(), 66, 10)), 4)
    End Sub

    <Fact>
    Public Sub CheckInstrRodsFindsTheLastInstDatLine()
        ' last.hgz uses instrument 338120, which is inst.dat's last line.
        Dim dir = NewDir()
        OpenProject(dir, "last.hgz")
        ' The check uses the already opened last.hgz without any further file pick.
        Ui.Run(Sub() Ui.Main.mnuChkCalRec.PerformClick())
        Assert.Contains("All equipment in Rods.dat and Inst.dat files.", Ui.Messages)
        ' No last_Cal.err may be written when every instrument and rod is found.
        Assert.False(File.Exists(Path.Combine(dir, "last_Cal.err")))
    End Sub

    <Fact>
    Public Sub CheckVertObsWritesItsErrorFileAndStamp()
        Dim dir = NewDir()
        OpenProject(dir)
        Ui.Run(Sub() Ui.Main.mnuChkVObs.PerformClick())
        Assert.True(Ui.Messages.Any(Function(m) m.StartsWith("File checking complete.")), String.Join(" / ", Ui.Messages))
        ' The error file is named from the project name plus "_hgz.err".
        Dim errText = File.ReadAllText(Path.Combine(dir, "sample_hgz.err"))
        ' Checking also stamps the project file itself with "CHECKED BY MELVOLIO".
        Assert.Contains("CHECKED BY MELVOLIO", File.ReadAllText(Path.Combine(dir, "sample.hgz")))
        Ui.Run(Sub()
                   Dim shown = Application.OpenForms.OfType(Of Melvolio.frmEdit)().Where(Function(f) f.Visible AndAlso f.Text = "Errors and Warnings").ToList()
                   ' The shown list must equal the error file with each CRLF turned into LF.
                   Assert.Equal(errText.Replace(vbCrLf, vbLf), shown.Single().txtEdit.Text)
                   shown(0).Close()
               End Sub)
        ' Designation 1+50 (a plus at column 16) and a *41* with a blank start time are reported; the check goes on.
        Dim lines = File.ReadAllLines(Path.Combine(dir, "sample.hgz"))
        ' The record type sits in columns 7 to 10, so "000040*30*0001..." matches "*30*".
        Dim i30 = Array.FindIndex(lines, Function(l) Mid(l, 7, 4) = "*30*"), i41 = Array.FindIndex(lines, Function(l) Mid(l, 7, 4) = "*41*")
        ' Left keeps columns 1 to 14 and "1+50" fills columns 15 to 18, putting the plus at column
        ' 16.
        lines(i30) = Left(lines(i30), 14) & "1+50" & Mid(lines(i30), 19)
        ' Columns 26 to 29 of the first *41* record are blanked.
        lines(i41) = Left(lines(i41), 25) & "    " & Mid(lines(i41), 30)
        File.WriteAllLines(Path.Combine(dir, "sample.hgz"), lines)
        Ui.Run(Sub() Ui.Main.mnuChkVObs.PerformClick())
        errText = File.ReadAllText(Path.Combine(dir, "sample_hgz.err"))
        ' FindIndex counts from 0, so the line number in the report is i41 + 1.
        Assert.True(errText.Contains("Line " & (i41 + 1) & " Time blank"), errText)
        Assert.Contains("END OF ERROR LISTING", errText)
        Assert.DoesNotContain("plus sign", errText)
        Ui.Run(Sub() Application.OpenForms.OfType(Of Melvolio.frmEdit)().Last(Function(f) f.Text = "Errors and Warnings").Close())
    End Sub

    <Fact>
    Public Sub DigiloopWritesTheLoop()
        ' Observer number 1; the stored height of observer 1 is 1.55, so no height is asked.
        Dim lvl = Translate(Function() Ui.Main.mnuTransDigiloop, "loop.dgs", "1")
        ' Single fails unless exactly one B record was written.
        Dim b = Records(lvl, "B").Single()
        Assert.Equal("240315", Mid(b, 57, 6))
        Assert.Single(Records(lvl, "S"))
        Assert.Equal(0.3124, Val(Mid(Records(lvl, "E").Single(), 66, 10)), 4)
    End Sub

    <Fact>
    Public Sub TdsRawWritesTwoSetups()
        ' No input answers are queued for this translator.
        Dim lvl = Translate(Function() Ui.Main.mnuTransTDS, "tds.raw")
        Assert.Equal(2, Records(lvl, "S").Count)
        Assert.Equal(0.4223, Val(Mid(Records(lvl, "E").Single(), 66, 10)), 4)
    End Sub

    <Fact>
    Public Sub TopconLevWritesTheSection()
        ' Collimation asked once.
        Dim lvl = Translate(Function() Ui.Main.mnuMelvoLio, "topcon.lev", "2.5")
        ' Columns 51 to 60 of the single S record hold two temperatures with two spaces between
        ' them.
        Assert.Equal("20.6  21.6", Mid(Records(lvl, "S").Single(), 51, 10))
        Assert.Equal(0.3124, Val(Mid(Records(lvl, "E").Single(), 66, 10)), 4)
        ' A GTS300 w record (11 fields) gives its end temperature in tenths too.
        Dim raw2 = Path.Combine(Path.GetDirectoryName(lvl), "gts300.lev")
        ' Dropping one ",0" before 215_12 gives the w record one field fewer, and the new file is
        ' written next to the first output.
        File.WriteAllText(raw2, File.ReadAllText(Path.Combine(Ui.AppDir, "data", "trans", "topcon.lev")).Replace(",0,0,215_12", ",0,215_12"))
        ' The project from Translate stays open, so only the raw file, the defaults and the
        ' collimation answer are queued again.
        Ui.PickFile(raw2)
        AnswerDefaults()
        AnswerInput("2.5")
        Ui.Run(Sub() Ui.Main.mnuMelvoLio.PerformClick())
        ' Columns 35 to 38 of the E record must read 21.5, the raw 215 taken in tenths.
        Assert.Equal("21.5", Mid(Records(Path.ChangeExtension(raw2, ".lvl"), "E").Single(), 35, 4))
    End Sub

    <Fact>
    Public Sub R5ToHgzWritesNumberedRecords()
        Dim dir = NewDir()
        Ui.PickFile(Path.Combine(dir, "reduce.r5in"))
        ' A Yes is queued for the prompt matched by "Unix"; the output below is then checked for
        ' LF-only line ends.
        Ui.Press("Unix", "Yes")
        Ui.Run(Sub() Ui.Main.mnuR5ToHgz.PerformClick())
        Assert.Contains("Done!", Ui.Messages)
        Dim hgz = File.ReadAllText(Path.Combine(dir, "reduce.hgz"))
        Assert.DoesNotContain(vbCr, hgz)
        Dim lines = hgz.Split(CChar(vbLf))
        Assert.Equal("000010*AB*VERTOBS MDOT  MARYLAND DEPARTMENT OF TRANSPORTATION     88    20240402", lines(0))
        Assert.Equal("000040*30*0001K 512 1998               KM0.000   MT112.34567 AB12343905120765230", lines(3))
        ' No output line may contain "AD$".
        Assert.DoesNotContain(lines, Function(l) l.Contains("AD$"))
    End Sub

    <Fact>
    Public Sub Blue6ToHgzJoinsThe30And31Records()
        Dim dir = NewDir()
        Ui.PickFile(Path.Combine(dir, "blue6.r6in"))
        ' Here the prompt matched by "DOS" is answered Yes, and ReadAllLines splits the output on
        ' its line ends.
        Ui.Press("DOS", "Yes")
        Ui.Run(Sub() Ui.Main.mnuTransB6ToHgz.PerformClick())
        Assert.Contains("Done!", Ui.Messages)
        Dim lines = File.ReadAllLines(Path.Combine(dir, "blue6.hgz"))
        Dim rec30 = lines.Where(Function(l) Mid(l, 7, 4) = "*30*").ToList()
        ' Three *30* records are expected, each joined from a 30 and 31 pair.
        Assert.Equal(3, rec30.Count)
        ' Columns 11 to 39 hold the four-digit mark and then 25 designation characters.
        Assert.Equal("0001K 512 1998 RESET NORTHWES", Mid(rec30(0), 11, 29))
        ' Columns 62 to 67 of the same record hold the AB1234 code.
        Assert.Equal("AB1234", Mid(rec30(0), 62, 6))
        Assert.Equal(4, lines.Where(Function(l) Mid(l, 7, 4) = "*41*").Count)
    End Sub

    <Fact>
    Public Sub DosToUnixDropsTheCarriageReturns()
        Dim dir = NewDir()
        ' No project is opened; the copied sample1.lvl is converted in place.
        Ui.PickFile(Path.Combine(dir, "sample1.lvl"))
        Ui.Run(Sub() Ui.Main.mnuDosToUnix.PerformClick())
        Assert.Contains("1 file(s) converted to UNIX.", Ui.Messages)
        Dim text = File.ReadAllText(Path.Combine(dir, "sample1.lvl"))
        Assert.DoesNotContain(vbCr, text)
        ' The result must equal the shipped sample with every CR removed and nothing else changed.
        Assert.Equal(File.ReadAllText(Path.Combine(Ui.AppDir, "data", "sample", "sample1.lvl")).Replace(vbCr, ""), text)
    End Sub

    <Fact>
    Public Sub GsiWritesTheSetupAndSection()
        ' GSI-8 words: code 1 date 031524 and observer 001, code 2 instrument/rods/collimation,
        ' code 11 start, one setup, code 33 temperatures, code 99 end.
        Dim lvl = Translate(Function() Ui.Main.mnuTransRaw, "leica.gsi")
        ' The GSI date 031524 is written to the B record as 240315, in yymmdd order.
        Assert.Equal("240315", Mid(Records(lvl, "B").Single(), 57, 6))
        ' The first 12 characters hold the setup number and the first reading.
        Assert.Equal("S  1 1.52340", Left(Records(lvl, "S").Single(), 12))
        Assert.Equal(0.3124, Val(Mid(Records(lvl, "E").Single(), 66, 10)), 4)
    End Sub

    <Fact>
    Public Sub ZeissWritesTheBfSection()
        Dim lvl = Translate(Function() Ui.Main.mnuTransZeiss, "zeiss.dat")
        Assert.Equal("240315", Mid(Records(lvl, "B").Single(), 57, 6))
        Assert.Equal("S  1 1.52340", Left(Records(lvl, "S").Single(), 12))
        Dim e = Records(lvl, "E").Single()
        ' Columns 3 to 6 of the E record hold "   2" and columns 35 to 38 the temperature 21.0.
        Assert.Equal("   2", Mid(e, 3, 4))
        Assert.Equal("21.0", Mid(e, 35, 4))
        Assert.Equal(0.3124, Val(Mid(e, 66, 10)), 4)
    End Sub

    <Fact>
    Public Sub DigiloopDsJoinsItsThreeFiles()
        Dim dir = NewDir()
        OpenProject(dir)
        ' The three parts are queued in the order .40A, .41B, .41A.
        For Each ext In {".40A", ".41B", ".41A"}
            Ui.PickFile(Path.Combine(dir, "kern" & ext))
        Next
        ' No rod-2 code is typed: rods.dat gives 396 for rod 28108.
        AnswerDefaults("")
        Ui.Run(Sub() Ui.Main.mnuTransDigiloopDSD.PerformClick())
        Dim lvl = Path.Combine(dir, "kern.lvl")
        Dim b = Records(lvl, "B").Single()
        ' Columns 52 to 62 hold the start time 0830, a space and the date 240315.
        Assert.Equal("0830 240315", Mid(b, 52, 11))
        ' The sum record's first and second IDs (1 and 2) keep their order in the B and E records.
        Assert.Equal("1 2", Mid(b, 48, 3))
        ' The run's observer is 3 (RTK), whose height is 1.48 (observer 1's is 1.55).
        Assert.Equal("RTK", Mid(b, 3, 3))
        Assert.Equal("1.48", Mid(b, 66, 4))
        Dim iRec = Records(lvl, "I").Single()
        Assert.Equal("396 28108", Mid(iRec, 42, 9))
        Assert.Equal("1.48", Mid(iRec, 65, 4))
        ' Readings are in half-centimetres: 304.68 / 200 m.
        Assert.Equal("S  1 1.52340", Left(Records(lvl, "S").Single(), 12))
        Dim e = Records(lvl, "E").Single()
        ' Columns 44 to 47 of the E record hold its time, 0915.
        Assert.Equal("0915", Mid(e, 44, 4))
        Assert.Equal("1 2", Mid(e, 40, 3))
        Assert.Equal(0.3124, Val(Mid(e, 66, 10)), 4)
    End Sub

    <Fact>
    Public Sub TdsThenPredictTempsAndCheckLvl()
        Dim dir = NewDir()
        OpenProject(dir)
        Ui.PickFile(Path.Combine(dir, "tds.raw"))
        AnswerDefaults()
        Ui.Press("predict temperatures", "Yes")
        Ui.Press("check it now", "Yes")
        ' The handler stores the list text here through the closure; it stays Nothing if no
        ' frmEdit opens.
        Dim shown As String = Nothing
        ' The captured list is closed at once.
        Ui.Answer(Of Melvolio.frmEdit)(Sub(f)
                                           shown = f.txtEdit.Text
                                           f.Close()
                                       End Sub)
        Ui.Run(Sub() Ui.Main.mnuTransTDS.PerformClick())
        Dim lvl = Path.Combine(dir, "tds.lvl")
        ' PredictTemps fills the probe temperatures of every S record.
        Assert.All(Records(lvl, "S"), Sub(l) Assert.Matches("^\d+\.\d +\d+\.\d$", Mid(l, 50, 11).Trim()))
        ' The error and warning counts must arrive as one message, joined by CRLF.
        Assert.Contains(" 0 Errors found." & vbCrLf & " 4 Warnings found.", Ui.Messages)
        Assert.Contains("Warning-Number of measurements", shown)
    End Sub
End Class
