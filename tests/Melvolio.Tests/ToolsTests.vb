''' <summary>The Tools menu jobs, each run through its menu item on a copy of small projects.</summary>
Public Class ToolsTests

    ''' <summary>Copies the sample project and the tools data to a new folder and gives its path.</summary>
    Private Shared Function Folder() As String
        Ui.Start()
        Dim dir = Path.Combine(Path.GetTempPath(), "tools" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(dir)
        Directory.CreateDirectory(Path.Combine(Environment.GetEnvironmentVariable("HOME"), ".local/share/Trash/files"))
        For Each f In Directory.GetFiles(Path.Combine(Ui.AppDir, "data", "sample")).Concat(Directory.GetFiles(Path.Combine(Ui.AppDir, "data", "tools")))
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        Return dir
    End Function

    ''' <summary>Opens the .hgz through File > Open with the description file given.</summary>
    Private Shared Sub OpenProject(hgz As String, des As String)
        Melvolio.RstObsFile = ""
        Ui.PickFile(hgz)
        Ui.PickFile(des)
        Ui.Run(Sub() Ui.Main.mnuFileOpenHgz.PerformClick())
    End Sub

    ''' <summary>Runs a menu item after Reset, with nothing queued but what the caller queued.</summary>
    Private Shared Sub Click(item As ToolStripMenuItem)
        Ui.Run(Sub() item.PerformClick())
    End Sub

    ''' <summary>Queues typed text and OK for the next input box whose title is given.</summary>
    Private Shared Sub Type(title As String, text As String)
        Ui.Answer(Function(f) f.Text = title,
                  Sub(f)
                      f.Controls.OfType(Of TextBox)().First().Text = text
                      Ui.ClickButton(f, "OK")
                  End Sub)
    End Sub

    <Fact>
    Public Sub AddDummyDescAppendsOnlyThePartsMissingMark()
        Ui.Reset()
        Dim dir = Folder()
        OpenProject(Path.Combine(dir, "two.hgz"), Path.Combine(dir, "two.dsc"))
        Type("Add Dummy Point", "1")
        Ui.PickFile(Path.Combine(dir, "two.dsc"))
        Click(Ui.Main.mnuAddDummyDesc)
        Assert.Contains("1 Dummy description(s) created.", Ui.Messages)
        Dim dsc = File.ReadAllText(Path.Combine(dir, "two.dsc"))
        Assert.Contains("@0002", dsc)
        Assert.DoesNotContain("@0004", dsc)
        Assert.DoesNotContain("@0000", dsc)
    End Sub

    <Fact>
    Public Sub AddPidsFromRestartPutsThe90PidAtColumn17()
        Ui.Reset()
        Dim dir = Folder()
        Dim hgz = Path.Combine(dir, "sample.hgz")
        Dim lines = File.ReadAllLines(hgz).ToList()
        lines(5) = lines(5).Replace("AB1235", "      ")
        lines.Insert(lines.Count - 1, "000175*90*             L 512 1998")
        File.WriteAllText(hgz, String.Join(vbCrLf, lines) & vbCrLf)
        OpenProject(hgz, Path.Combine(dir, "sample.des"))
        Ui.PickFile(Path.Combine(dir, "sample.restart"))
        Click(Ui.Main.mnuAddPIDsRestart)
        Dim text = File.ReadAllText(hgz)
        Assert.Contains("000060*30*0002L 512 1998               KM0.913   MT114.48015 AB1235", text)
        Assert.Contains("000175*90*      AB1235 L 512 1998", text)
        Assert.Contains("1 PIDs added to file." & vbCrLf & "0 PIDs added to .des file.", Ui.Messages)
    End Sub

    <Fact>
    Public Sub SplitLvlWritesEveryRecordOfEachDay()
        Ui.Reset()
        Dim dir = Folder()
        Ui.PickFile(Path.Combine(dir, "twodays.lvl"))
        Click(Ui.Main.mnuSplitLvlFile)
        Assert.Contains("Done!", Ui.Messages)
        Dim day1 = File.ReadAllLines(Path.Combine(dir, "20240315.lvl"))
        Dim day2 = File.ReadAllLines(Path.Combine(dir, "20240316.lvl"))
        Dim input = File.ReadAllLines(Path.Combine(dir, "twodays.lvl"))
        ' Every record of the input lands in its day file (E lines and the B line that opens day 2
        ' included); day 2 starts with a bare I and C line.
        Assert.StartsWith("B JDS MLG    3 M 512 2003", day2(2))
        Assert.Equal(input.Length, day1.Length + day2.Length - 2)
        ' Split again: day 1 is overwritten, and day 2, whose file now exists, goes whole into one
        ' lettered file.
        Ui.PickFile(Path.Combine(dir, "twodays.lvl"))
        Ui.Press("Overwrite?", "Yes")
        Click(Ui.Main.mnuSplitLvlFile)
        Assert.Equal(day2, File.ReadAllLines(Path.Combine(dir, "20240316a.lvl")))
        Assert.False(File.Exists(Path.Combine(dir, "20240316b.lvl")))
    End Sub

    <Fact>
    Public Sub AddPidsFromDesFillsTheOpenHgzNotTheHgz88()
        Ui.Reset()
        Dim dir = Folder()
        Dim hgz = Path.Combine(dir, "sample.hgz")
        File.WriteAllText(hgz, File.ReadAllText(hgz).Replace("AB1235", "      "))
        ' Mark 1's PID is blank in the .des: the one in the .hgz stays.
        Dim des = Path.Combine(dir, "sample.des"), latin1 = Text.Encoding.GetEncoding(28591)
        File.WriteAllText(des, File.ReadAllText(des, latin1).Replace("AB1234", "      "), latin1)
        OpenProject(hgz, des)
        ' An .hgz88 opened earlier in the session stays named.
        File.WriteAllText(Path.Combine(dir, "old.hgz88"), "000010*AB*" & vbCrLf)
        Melvolio.RstObsFile = Path.Combine(dir, "old.hgz88")
        Click(Ui.Main.mnuAddPidsdes)
        Assert.Contains("000060*30*0002L 512 1998               KM0.913   MT114.48015 AB1235", File.ReadAllText(hgz))
        Assert.Contains("MT112.34567 AB1234", File.ReadAllText(hgz))
        Assert.Contains("1 PIDs added!", Ui.Messages)
    End Sub
    <Fact>
    Public Sub AddDesignationsCopiesTheDscDesignation()
        Ui.Reset()
        Dim dir = Folder()
        Dim hgz = Path.Combine(dir, "sample.hgz")
        OpenProject(hgz, Path.Combine(dir, "sample.dsc"))
        Click(Ui.Main.mnuAddDesigToHgz)
        Assert.Contains("1 designations changed!", Ui.Messages)
        Assert.Contains("000050*30*0001K 512 1998 RESET         KM0.000", File.ReadAllText(hgz))
    End Sub

    <Fact>
    Public Sub AddPosWritesTheDscPositionsOfMatchingMarks()
        Ui.Reset()
        Dim dir = Folder()
        Dim hgz = Path.Combine(dir, "sample.hgz")
        ' Mark 2's line ends at column 67 and mark 3's at column 60, before any position.
        Dim lines = File.ReadAllLines(hgz)
        lines(5) = lines(5).Substring(0, 67)
        lines(6) = lines(6).Substring(0, 60)
        File.WriteAllText(hgz, String.Join(vbCrLf, lines) & vbCrLf)
        OpenProject(hgz, Path.Combine(dir, "sample.dsc"))
        Click(Ui.Main.mnuAddPos)
        Dim text = File.ReadAllText(hgz)
        Assert.Contains("MT114.48015 AB12353905150765153", text)
        Assert.Contains("MT113.45662" & Space(7) & "3905210765119", text)
        ' Mark 1's designation differs in the .dsc, so it is listed and keeps its position.
        Assert.Contains("MT112.34567 AB12343905120765230", text)
        Assert.Contains(Ui.Messages, Function(m) m.Contains("1  K 512 1998 RESET"))
    End Sub

    <Fact>
    Public Sub CompareElevationsShiftsToTheSelectedMarkAndSaves()
        Ui.Reset()
        Dim dir = Folder()
        Dim hgz = Path.Combine(dir, "sample.hgz")
        OpenProject(hgz, Path.Combine(dir, "sample.des"))
        Ui.Answer(Of Melvolio.frmListView)(Sub(f)
                                               f.ListView1.Items(0).Selected = True
                                               ' Later, so the viewer and boxes they open are answered too.
                                               f.BeginInvoke(Sub()
                                                                 f.cmdCSVFile.PerformClick()
                                                                 f.cmdOkay.PerformClick()
                                                             End Sub)
                                           End Sub)
        Click(Ui.Main.mnuChangeElev)
        Assert.Contains("Changes saved to VERTOBS (.hgz) file.", Ui.Messages)
        Dim text = File.ReadAllText(hgz)
        Assert.Contains("MT112.34600 AB1234", text)
        Assert.Contains("MT114.48048 AB1235", text)
        Assert.Contains("0001,AB1234", File.ReadAllText(Path.Combine(dir, "Data.csv")).Replace(" ", ""))
        ' A mark with no description elevation gives no shift, so the elevations stay as they are.
        Ui.Answer(Of Melvolio.frmListView)(Sub(f)
                                               f.ListView1.Items(2).Selected = True
                                               f.BeginInvoke(Sub() f.cmdOkay.PerformClick())
                                           End Sub)
        Click(Ui.Main.mnuChangeElev)
        Assert.Equal(text, File.ReadAllText(hgz))
    End Sub
    <Fact>
    Public Sub ChangeSsnsRenumbersToTheDescriptionOrder()
        Ui.Reset()
        Dim dir = Folder()
        Dim hgz = Path.Combine(dir, "sample.hgz")
        OpenProject(hgz, Path.Combine(dir, "sample.des"))
        Ui.PickFile(Path.Combine(dir, "renum.dsc"))
        Click(Ui.Main.mnuChgSSN)
        Dim text = File.ReadAllText(hgz)
        Assert.Contains("000050*30*0003K 512 1998", text)
        Assert.Contains("000070*30*0001M 512 2003", text)
        Assert.Contains("000090*41*24031500030002", text)
        Assert.Contains("000100*43*240315000300020830", text)
        Assert.Contains(Ui.Messages, Function(m) m.EndsWith(" SSNs changed!"))
    End Sub

    <Fact>
    Public Sub ChangeTimeZoneTakesTheZoneOfTheDesCounty()
        Ui.Reset()
        Dim dir = Folder()
        Dim hgz = Path.Combine(dir, "sample.hgz")
        File.WriteAllText(hgz, File.ReadAllText(hgz).Replace(".012Q08", ".012R08").Replace("0002Q0830", "0002R0830"))
        OpenProject(hgz, Path.Combine(dir, "sample.des"))
        ' A rod depth in feet: the reindex before the change stores it in metres, with its unit.
        Ui.Run(Sub()
                   Dim n = FreeFile()
                   FileOpen(n, Melvolio.DesFile, OpenMode.Random, , , Len(Melvolio.Desc))
                   FileGet(n, Melvolio.Desc, 2)
                   Melvolio.Desc.RPDepth = "10"
                   Melvolio.Desc.RPUnits = "FT"
                   FilePut(n, Melvolio.Desc, 2)
                   FileClose(n)
               End Sub)
        Click(Ui.Main.mnuChgTZ)
        Dim text = File.ReadAllText(hgz)
        Assert.Contains("155300050      .012Q0815", text)
        Assert.Contains("000090*41*24031500010002Q0830", text)
        Assert.Contains("3 Time zone characters changed.", Ui.Messages)
        ' A second run leaves the depth as it is.
        Click(Ui.Main.mnuChgTZ)
        Ui.Run(Sub()
                   Dim n = FreeFile()
                   FileOpen(n, Melvolio.DesFile, OpenMode.Random, , , Len(Melvolio.Desc))
                   FileGet(n, Melvolio.Desc, 2)
                   FileClose(n)
                   Assert.Equal("3.0 M", Trim(Melvolio.Desc.RPDepth) & " " & Trim(Melvolio.Desc.RPUnits))
               End Sub)
    End Sub
    <Fact>
    Public Sub CorrectUpperProbeTempsAddsTheBias()
        Ui.Reset()
        Dim dir = Folder()
        Dim lvl = Path.Combine(dir, "sample1.lvl")
        Type("Correct Upper Probe Temps", "0.5")
        Ui.PickFile(lvl)
        Click(Ui.Main.mnuCorrUpperT)
        Assert.Contains("Done!", Ui.Messages)
        Assert.Equal("S  1 1.14603  3 0.05 37.99 0.98238  3 0.06 38.11  13.1  14.1", File.ReadAllLines(lvl)(3))
        ' A bias over 1 is refused with a message, and the program keeps running.
        Type("Correct Upper Probe Temps", "1.5")
        Click(Ui.Main.mnuCorrUpperT)
        Assert.Contains("Invalid bias!", Ui.Messages)
        Ui.Run(Sub() Assert.True(Ui.Main.Visible))
        ' An empty file is reported, not corrected.
        Ui.Reset()
        File.WriteAllText(lvl, "")
        Type("Correct Upper Probe Temps", "0.5")
        Ui.PickFile(lvl)
        Click(Ui.Main.mnuCorrUpperT)
        Assert.Equal({lvl & " file empty!"}, Ui.Messages)
    End Sub

    <Fact>
    Public Sub CombineRawFilesJoinsTheChosenFiles()
        Ui.Reset()
        Dim dir = Folder()
        Ui.PickFile("""" & Path.Combine(dir, "sample1.lvl") & """ """ & Path.Combine(dir, "sample2.lvl") & """")
        Ui.PickFile(Path.Combine(dir, "both.lvl"))
        Click(Ui.Main.mnuCombine)
        Assert.Contains("2 files combined.", Ui.Messages)
        Assert.Equal(File.ReadAllLines(Path.Combine(dir, "sample1.lvl")).Concat(File.ReadAllLines(Path.Combine(dir, "sample2.lvl"))),
                     File.ReadAllLines(Path.Combine(dir, "both.lvl")))
    End Sub
    <Fact>
    Public Sub Convert12To24HoursInHgzAndLvl()
        Ui.Reset()
        Dim dir = Folder()
        Dim hgz = Path.Combine(dir, "sample.hgz")
        File.WriteAllText(hgz, File.ReadAllText(hgz).Replace("Q0815", "Q0315").Replace("0002Q08300915", "0002Q02300315"))
        OpenProject(hgz, Path.Combine(dir, "sample.des"))
        Click(Ui.Main.mnuConvTimeHGZ)
        Assert.Contains("3 Changed.", Ui.Messages)
        Assert.Contains(".012Q1515", File.ReadAllText(hgz))
        Assert.Contains("0002Q14301515", File.ReadAllText(hgz))
        Dim lvl = Path.Combine(dir, "sample1.lvl")
        File.WriteAllText(lvl, File.ReadAllText(lvl).Replace(" 0830 240315", " 0130 240315"))
        Ui.PickFile(lvl)
        Click(Ui.Main.mnuConvTimeLVL)
        Assert.Contains(" 1330 240315", File.ReadAllText(lvl))
    End Sub
    <Fact>
    Public Sub InsertTempsAveragesTheLoggerRowsOfEachSight()
        Ui.Reset()
        Dim dir = Folder()
        Dim lvl = Path.Combine(dir, "temps.lvl")
        Ui.PickFile(lvl)
        Ui.PickFile(Path.Combine(dir, "hh306a.txt"))
        Click(Ui.Main.mnuInsertTempsFromHH306A)
        Assert.Contains("12 Temperatures inserted!", Ui.Messages)
        ' The upper value (20.0) goes to the upper probe column 56-60, the lower (18.0) to 50-54.
        Assert.StartsWith("S  1 1.14603  3 0.05 37.99 0.98238  3 0.06 38.11  18.0  20.0 0831", File.ReadAllLines(lvl)(3))
        ' Correct Upper Probe Temps then moves the upper value only.
        Type("Correct Upper Probe Temps", "0.5")
        Ui.PickFile(lvl)
        Click(Ui.Main.mnuCorrUpperT)
        Assert.StartsWith("S  1 1.14603  3 0.05 37.99 0.98238  3 0.06 38.11  18.0  20.5 0831", File.ReadAllLines(lvl)(3))
    End Sub
    <Fact>
    Public Sub PredictTempsFillsTheSightTemperatures()
        Ui.Reset()
        Dim dir = Folder()
        OpenProject(Path.Combine(dir, "sample.hgz"), Path.Combine(dir, "sample.des"))
        Dim lvl = Path.Combine(dir, "sample1.lvl")
        Ui.PickFile(lvl)
        Ui.Press("Warning!", "Yes")
        Click(Ui.Main.mnuPredictTemps)
        Assert.Contains("Processing complete." & vbCrLf & " 0 Errors found.", Ui.Messages)
        Dim s1 = File.ReadAllLines(lvl)(3)
        Assert.StartsWith("S  1 1.14603  3 0.05 37.99 0.98238  3 0.06 38.11", s1)
        Assert.NotEqual("  13.1  13.6", s1.Substring(48, 12))
        ' Predict's forward step with the ellipsoid unset takes the default ellipsoid, as GeoFwd2
        ' does (its longitude runs the other way): 10 km at 45 degrees from 39 N.
        Dim keep = {Melvolio.dbla, Melvolio.e2, Melvolio.ep2}
        Dim lat1 = 39 * Math.PI / 180, lon1 = 1.0, az = Math.PI / 4, d = 10000.0, lat2, lon2, bk, lat2b, lon2b, bkb As Double
        Try
            Melvolio.dbla = 0 : Melvolio.e2 = 0 : Melvolio.ep2 = 0
            Melvolio.GeoFwd(lat1, lon1, lat2, lon2, az, bk, d)
            Melvolio.GeoFwd2(lat1, lon1, lat2b, lon2b, az, bkb, d)
        Finally
            Melvolio.dbla = keep(0) : Melvolio.e2 = keep(1) : Melvolio.ep2 = keep(2)
        End Try
        Assert.Equal(lat2b, lat2, 9)
        Assert.Equal(lon2b - lon1, lon1 - lon2, 9)
    End Sub
    <Fact>
    Public Sub RenumberLinesOfHgzAndInstDat()
        Ui.Reset()
        Dim dir = Folder()
        Dim hgz = Path.Combine(dir, "sample.hgz")
        File.WriteAllText(hgz, File.ReadAllText(hgz).Replace("000060*30*", "000055*30*"))
        OpenProject(hgz, Path.Combine(dir, "sample.des"))
        Click(Ui.Main.mnuRenumber)
        Assert.Contains("VERTOBS Renumbered!", Ui.Messages)
        Assert.Equal("000060*30*0002", File.ReadAllLines(hgz)(5).Substring(0, 14))
        ' inst.dat from a support folder of the test's own.
        Dim keep = Melvolio.SupportFilePath
        File.WriteAllLines(Path.Combine(dir, "inst.dat"), File.ReadAllLines(Path.Combine(Ui.AppDir, "inst.dat")).Select(Function(l, i) If(i = 2, "000017" & l.Substring(6), l)))
        Melvolio.SupportFilePath = dir & "\"
        Try
            Click(Ui.Main.mnuRenumInstDat)
        Finally
            Melvolio.SupportFilePath = keep
        End Try
        Dim inst = File.ReadAllLines(Path.Combine(dir, "inst.dat"))
        Assert.Equal(File.ReadAllLines(Path.Combine(Ui.AppDir, "inst.dat")), inst)
    End Sub
    ''' <summary>The text of the open viewer whose caption is given.</summary>
    Private Shared Function Viewer(caption As String) As String
        Dim text As String = Nothing
        Ui.Run(Sub()
                   Dim f = Application.OpenForms.OfType(Of Melvolio.frmEdit)().Last(Function(x) x.Text = caption)
                   text = f.txtEdit.Text
                   f.Close()
               End Sub)
        Return text
    End Function

    <Fact>
    Public Sub FindProblemCharactersListsTheTabAndTheAccent()
        Ui.Reset()
        Dim dir = Folder()
        Ui.PickFile(Path.Combine(dir, "probchar.txt"))
        Click(Ui.Main.mnuFindProbChar)
        Dim report = File.ReadAllLines(Path.Combine(dir, "probchar-rtp.txt")).Select(Function(l) String.Join(" ", l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries))).ToList()
        Assert.Contains("4 1 4 9 Horizontal tab", report)
        ' The accent is the second character of line 2.
        Assert.Contains("11 2 2 233 Extended ASCII character", report)
        Assert.Contains("This is a DOS file.", report)
    End Sub

    <Fact>
    Public Sub CompLvlDhReportsEachLeg()
        Ui.Reset()
        Dim dir = Folder()
        OpenProject(Path.Combine(dir, "sample.hgz"), Path.Combine(dir, "sample.des"))
        Type("Compute LVL_DH", "1 2 3")
        Click(Ui.Main.mnuCompLvlDh)
        Dim report = Viewer("LVL_DH")
        Assert.Contains("0001 K 512 1998                      0002 L 512 1998                         2.13400     0.02      2.13402", report)
        Assert.Contains("0002 L 512 1998                      0003 M 512 2003                        -1.02300    -0.01     -1.02301", report)
    End Sub
    <Fact>
    Public Sub SunPositionAtNoonIsSouthAndHighAndPrints()
        Ui.Reset()
        Folder()
        Click(Ui.Main.mnuCompSun)
        Ui.Answer(Function(f) f.Text = "Print",
                  Sub(f) Ui.ClickButton(f, "OK"))
        Ui.Run(Sub()
                   Dim f = Melvolio.My.MyProject.Forms.frmSunPos
                   f.DTP1.Value = New Date(2024, 6, 20, 12, 0, 0)
                   f.txtTime.Text = "12:00:00"
                   f.txtGMTOffset.Text = "5"
                   f.txtLat.Text = "39-00-00"
                   f.txtLon.Text = "077-00-00"
                   f.cmdOkay.PerformClick()
                   Assert.Equal("171-40-11", f.lblSunAz.Text)
                   Assert.Equal("74-17-51", f.lblSunAlt.Text)
                   ' A half-hour offset counts in full: 12:30 local at 4.5 hours is the same 17:00 GMT.
                   f.txtTime.Text = "12:30:00"
                   f.txtGMTOffset.Text = "4.5"
                   f.cmdOkay.PerformClick()
                   Assert.Equal({"171-40-11", "74-17-51"}, {f.lblSunAz.Text, f.lblSunAlt.Text})
                   f.btnPrint.PerformClick()
                   f.Close()
               End Sub)
        Assert.Equal({"1 Pages sent to printer"}, Ui.Messages)
    End Sub
    <Fact>
    Public Sub TimeZoneCalculatorGivesTheCountyZone()
        Ui.Reset()
        Dim dir = Folder()
        Click(Ui.Main.mnuTZCalc)
        Ui.Run(Sub()
                   Dim f = Melvolio.My.MyProject.Forms.frmTimeZoneInfo
                   f.cboCountry.Text = "US"
                   f.cboState.Text = "MD"
                   f.cboCounty.Text = "HOWARD"
                   f.DTP.Value = New Date(2024, 1, 15)
                   Dim winter = f.txtTZLetter.Text & " " & f.txtTZName.Text
                   f.DTP.Value = New Date(2024, 7, 15)
                   Assert.Equal("R Eastern Standard Time", winter)
                   Assert.Equal("Q Eastern Daylight Saving Time", f.txtTZLetter.Text & " " & f.txtTZName.Text)
                   ' A day-first culture reads the daylight saving dates the same way.
                   Dim culture = System.Threading.Thread.CurrentThread.CurrentCulture
                   System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-GB")
                   f.DTP.Value = New Date(2024, 7, 16)
                   System.Threading.Thread.CurrentThread.CurrentCulture = culture
                   Assert.Equal("Q Eastern Daylight Saving Time", f.txtTZLetter.Text & " " & f.txtTZName.Text)
                   ' The country list is loaded from Country.dat.
                   Assert.Contains("US UNITED STATES", f.cboCountry.Items.Cast(Of String)())
                   ' Mexico, the last country of Country.dat, lists all of its states.
                   f.cboCountry.Text = "MX"
                   GetType(Melvolio.frmTimeZoneInfo).GetMethod("cboCountry_Leave", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.cboCountry, EventArgs.Empty})
                   Assert.Equal({"BC BAJA CALIFORNIA", "SO SONORA"}, f.cboState.Items.Cast(Of String)())
                   ' With the region MEXICO in Baja California's row, daylight time begins on 7 April 2024.
                   File.WriteAllLines(Path.Combine(dir, "TimeZones.dat"), File.ReadAllLines(Path.Combine(Ui.AppDir, "TimeZones.dat")).
                                      Select(Function(l) If(l.StartsWith("RB*;BC"), l.Substring(0, 79) & "MEXICO", l)))
                   Dim keep = Melvolio.SupportFilePath
                   Melvolio.SupportFilePath = dir & "\"
                   Try
                       f.cboState.Text = "BC"
                       f.cboCounty.Text = ""
                       f.DTP.Value = New Date(2024, 3, 20)
                   Finally
                       Melvolio.SupportFilePath = keep
                   End Try
                   Assert.Equal("U", f.txtTZLetter.Text)
                   f.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub ConvertR6ToDatWritesControlObservationsAndCoordinates()
        Ui.Reset()
        Dim dir = Folder()
        Dim r6 = Path.Combine(dir, "line.r6")
        ' A long file (10,000 ignored 16* lines) must not push the PIDs past the 10,000 the web
        ' lookup takes.
        File.AppendAllText(r6, String.Concat(Enumerable.Repeat("16*" & vbCrLf, 10000)))
        Ui.PickFile(r6)
        Ui.Answer(Of Melvolio.dlgOptions)(Sub(f)
                                              f.Option_0.Checked = True
                                              f.OKButton.PerformClick()
                                          End Sub)
        Click(Ui.Main.mnuConvertR6ToDat)
        Assert.Equal({"Done!"}, Ui.Messages)
        Dim dat = File.ReadAllLines(r6 & ".dat")
        ' Control heights come from the web service for every PID.
        Assert.Equal({"# E 0001   98.76500 !", "# E 0002  104.22100 !", "# E 0003  110.90300 !"}, dat.Skip(2).Take(3))
        ' The 43* corrections (thousandths) are added: 5.456 + 0.016.
        Assert.StartsWith("L 0001-0002    5.47200  914 'G 21", dat(5))
        ' A 42* section carries its difference in columns 66-75 too: -7.5388 + 0.005.
        Assert.StartsWith("L 0003-0001   -7.53380 1751 'F 21", dat(7))
        Assert.Equal("C 0001  4300850   298191", dat(8))
    End Sub
    ''' <summary>Mono's own configuration parser (the runtime's exported entry).</summary>
    Private Declare Sub mono_config_parse_memory Lib "__Internal" (ByVal config As String)

    ''' <summary>
    ''' Starts the total station stand-in (stubs/TotalStation/start.sh) on a pseudo-terminal at port
    ''' and gives its process. Debian's Mono 6.8 cannot set 7E1 or the modem lines on a Linux
    ''' pseudo-terminal (the kernel keeps CS8 and has no TIOCMGET), so those two native calls of
    ''' SerialPort are mapped to a no-op here; the line settings are left to socat.
    ''' </summary>
    Private Shared Function TotalStationStandIn(port As String) As Process
        mono_config_parse_memory("<configuration><dllmap dll=""MonoPosixHelper"" target=""libMonoPosixHelper.so"">" &
            "<dllentry dll=""libMonoPosixHelper.so"" name=""set_signal"" target=""getpid""/>" &
            "<dllentry dll=""libMonoPosixHelper.so"" name=""set_attributes"" target=""getpid""/></dllmap></configuration>")
        Dim root = Path.GetFullPath(Path.Combine(Ui.AppDir, "..", "..", "..", "..", ".."))
        Dim p = Process.Start("bash", """" & Path.Combine(root, "stubs", "TotalStation", "start.sh") & """ " & port)
        For i = 1 To 600
            If File.Exists(port & "-dev") Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Threading.Thread.Sleep(2000)
        Return p
    End Function

    <Fact>
    Public Sub ManualTotalStationTakesTheReadingsGiven()
        ' With no instrument the readings come in the input string, after a first word.
        Dim strHa = "", strVa = "", strD = "", strUnits = "", strRxd = "HVD 123.4530 89.5950 12.345", strErr = ""
        Dim strKeep = Melvolio.strInstMake
        Melvolio.strInstMake = "MANUAL"
        Try
            Melvolio.GetHVD(3, 1, strHa, strVa, strD, strUnits, strRxd, strErr)
            Assert.Equal("", strErr)
            Assert.Equal({"123.4530", "89.5950", "12.345"}, {strHa, strVa, strD})
            ' Space formatting splits each angle at its own point: one whole digit horizontal, two vertical.
            strRxd = "HVD 1.4530 89.5950 12.345"
            Melvolio.GetHVD(3, 1, strHa, strVa, strD, strUnits, strRxd, strErr, blnSpcFmt:=True)
        Finally
            Melvolio.strInstMake = strKeep
        End Try
        Assert.Equal({"1 45 30", "89 59 50"}, {strHa, strVa})
    End Sub

    <Fact>
    Public Sub StationAndSignKeepTheFraction()
        ' A station keeps its decimal, and a small negative number is signed "-".
        Assert.Equal("12+34.5", Melvolio.FmtSta(1234.5, 1))
        Assert.Equal("-", Melvolio.Sn(-0.4))
    End Sub

    <Fact>
    Public Sub RiverCrossingSideAndZenithSet()
        Ui.Reset()
        Dim dir = Folder()
        OpenProject(Path.Combine(dir, "sample.hgz"), Path.Combine(dir, "sample.des"))
        Click(Ui.Main.mnuToolsRiverXing)
        ' The program's own default instances (they live on the UI thread).
        Dim river As Melvolio.frmRiver = Nothing
        Dim z As Melvolio.frmZenith = Nothing
        Ui.Run(Sub()
                   river = Melvolio.My.MyProject.Forms.frmRiver
                   z = Melvolio.My.MyProject.Forms.frmZenith
               End Sub)
        ' A new file for near side "a": the zenith form gets side "A".
        Type("Occasion", "1")
        Type("Occupied Side", "a")
        Ui.PickFile(Path.Combine(dir, "new.lvl"))
        Ui.Run(Sub() river.mnuNewLvl.PerformClick())
        Ui.Run(Sub() Assert.Equal("A", z.txtOccSide.Text))
        ' An open side-A file with its theodolite record (JSI 101, target separations A and B).
        Dim lvl = Path.Combine(dir, "241215-1a.lvl")
        File.WriteAllText(lvl, "T A 101 000 439872   LEICA            TDM5005          70.0000 128.000" & vbCrLf)
        Dim port = Path.Combine(dir, "ts")
        SaveSetting("Melvolio", "Settings", "ComPort", port)
        Dim ts = TotalStationStandIn(port)
        Ui.PickFile(lvl)
        Ui.Run(Sub() river.mnuOpenLvl.PerformClick())
        Try
            Ui.Run(Sub()
                       river.btnZenith.PerformClick()
                       z.cboComPort.Text = GetSetting("Melvolio", "Settings", "ComPort")
                       z.txtTimeOut.Text = "3"
                       ' The upper target shot face left and (after CFACE) face right by the total
                       ' station; the lower target typed in (the keyboard path).
                       Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                       For Each box In {z.txtUpD, z.txtUpR}
                           GetType(Melvolio.frmZenith).GetMethod("txt_Gotfocus", flags).Invoke(z, {box, EventArgs.Empty})
                           z.btnShoot.PerformClick()
                       Next
                       z.txtLowD.Text = "90 00 40.0"
                       z.txtLowR.Text = "269 59 22.0"
                       ' Each box's Leave handler formats and checks it.
                       For Each box In {z.txtUpD, z.txtUpR, z.txtLowD, z.txtLowR}
                           GetType(Melvolio.frmZenith).GetMethod(box.Name & "_Leave", flags).Invoke(z, {box, EventArgs.Empty})
                       Next
                       z.txtSetNum.Text = "2"
                       z.btnComp.PerformClick()
                       z.btnSave.PerformClick()
                       ' Side A after backsight set 2: the foresights go to side B's target.
                       Assert.Equal("FS", z.cboBSFS.Text)
                       Assert.Equal("128.000", z.txtTargSep.Text)
                       z.Hide()
                       river.Close()
                   End Sub)
        Finally
            Process.Start("kill", ts.Id.ToString()).WaitForExit()
        End Try
        Dim lines = File.ReadAllLines(lvl)
        Assert.Equal("Z A BS 70.0000 02 " & lines(1).Substring(18, 4) & " 89 59 50.0 00.0 90 00 39.0 02.0", lines(1))
    End Sub

    <Fact>
    Public Sub RiverCrossingInstrumentRecordKeepsItsDefaults()
        Ui.Reset()
        Dim dir = Folder()
        OpenProject(Path.Combine(dir, "sample.hgz"), Path.Combine(dir, "sample.des"))
        Click(Ui.Main.mnuToolsRiverXing)
        Dim river As Melvolio.frmRiver = Nothing
        Ui.Run(Sub() river = Melvolio.My.MyProject.Forms.frmRiver)
        ' The record saves its fields as the level defaults: the other jobs' defaults are put back after.
        Dim arrOld = GetAllSettings("Melvolio", "Defaults")
        Try
            SaveSetting("Melvolio", "Defaults", "TempScale", "F")
            SaveSetting("Melvolio", "Defaults", "TimeZone", "E")
            Melvolio.gblVOrder = "2"
            Melvolio.gblVClass = "1"
            Type("Occasion", "1")
            Type("Occupied Side", "b")
            Ui.PickFile(Path.Combine(dir, "inst.lvl"))
            Ui.Run(Sub() river.mnuNewLvl.PerformClick())
            ' No start record kept; the instrument record accepted as the editor shows it.
            Ui.Answer(Of Melvolio.frmlvlEditor)(Sub(f) f.cmdExit.PerformClick())
            Ui.Answer(Of Melvolio.frmlvlEditor)(Sub(f) f.cmdSave.PerformClick())
            Ui.Run(Sub()
                       river.btnStart.PerformClick()
                       river.btnLevelInst.PerformClick()
                       river.Close()
                   End Sub)
            ' Temperature scale, time zone, order and class in columns 70, 72, 74 and 76.
            Assert.Equal("1.30 F E 2 1", File.ReadAllLines(Path.Combine(dir, "inst.lvl")).Single().Substring(64))
            Assert.Equal({"F", "E", "2", "1"}, {GetSetting("Melvolio", "Defaults", "TempScale"), GetSetting("Melvolio", "Defaults", "TimeZone"), Melvolio.gblVOrder, Melvolio.gblVClass})
        Finally
            DeleteSetting("Melvolio", "Defaults")
            For i = 0 To If(arrOld Is Nothing, -1, arrOld.GetUpperBound(0))
                SaveSetting("Melvolio", "Defaults", arrOld(i, 0), arrOld(i, 1))
            Next
        End Try
    End Sub
End Class
