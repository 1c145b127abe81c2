Imports Melvolio

''' <summary>
''' The web jobs (WebTools, Update, Register, Trouble Report and the other look-ups) against the
''' stand-in web service and FTP server that tests/run.sh starts on 127.0.0.1:8080 and 2121.
''' The project data/web/web.hgz holds the stand-in's marks HV1201 (OAK), HV1206 (H 21) and HV1208 (K 21).
''' </summary>
Public Class WebJobsTests
    Implements IDisposable

    ''' <summary>
    ''' The support files are the program's own, as when start.sh starts it: the runner starts it in
    ''' its folder, where an empty Support File Path stays relative and File > Open's ChDir loses them.
    ''' </summary>
    Public Sub New()
        Ui.Start()
        If SupportFilePath = "" Then SupportFilePath = Ui.AppDir & "/"
    End Sub

    ''' <summary>Leaves no recorded messages behind for the next test.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Reset()
    End Sub

    ''' <summary>Copies data/web to a fresh folder and gives back that folder.</summary>
    Private Shared Function CopyData() As String
        Dim strDir = Path.Combine(Path.GetTempPath(), "webjobs-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strDir)
        For Each strFile In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "web"))
            File.Copy(strFile, Path.Combine(strDir, Path.GetFileName(strFile)))
        Next
        Return strDir
    End Function

    ''' <summary>Opens a copy of web.hgz through File > Open, answering the IDB question.</summary>
    Private Shared Function OpenProject(Optional strIdb As String = "No") As String
        Dim strDir = CopyData()
        Ui.PickFile(Path.Combine(strDir, "web.hgz"))
        ' The next file dialog asks for a description (.des) file: the project has none.
        Ui.Answer(Function(f) f.GetType().FullName.Contains("CommonDialog"), Sub(f) Ui.ClickButton(f, "Cancel"))
        Ui.Press("Shall I get existing BM", strIdb)
        Ui.Run(Sub() Ui.Main.mnuFileOpenHgz.PerformClick())
        Return strDir
    End Function

    <Fact>
    Public Sub OpenHgzFillsElevationsFromTheService()
        Ui.Reset()
        OpenProject("Yes")
        Assert.True(Ui.Messages.Contains("Data retrieved from IDB."), String.Join("/", Ui.Messages))
        Assert.Equal("112.34500", modMelvolio.DesEl(1))
        Assert.Equal("110.90300", modMelvolio.DesEl(2))
        Assert.Equal("121.07600", modMelvolio.DesEl(3))
        Assert.True(modMelvolio.blnEBM(1))
    End Sub
    ''' <summary>The text of the newest open editor window whose title holds the words; closes it.</summary>
    Private Shared Function ViewerText(strTitle As String) As String
        Dim strText As String = Nothing
        Ui.Run(Sub()
                   Dim frm = Application.OpenForms.OfType(Of frmEdit)().LastOrDefault(Function(f) f.Text.Contains(strTitle))
                   Assert.True(frm IsNot Nothing, "no window " & strTitle & ": " & String.Join("/", Ui.Messages))
                   strText = frm.txtEdit.Text
                   frm.Close()
               End Sub)
        Return strText
    End Function

    <Fact>
    Public Sub AerialViewProjectWritesStyledKml()
        Ui.Reset()
        Dim strDir = OpenProject()
        Ui.Run(Sub() Ui.Main.mnuAViewProj.PerformClick())
        Dim strKml = File.ReadAllText(Path.Combine(strDir, "web.kml"))
        Assert.Contains("HV1206", strKml)
        ' Every line refers to a style defined in the header.
        Assert.Contains("<styleUrl>#DblRedLin</styleUrl>", strKml)
        Assert.DoesNotContain("<styleUrl>DblRedLin", strKml)
        ' Brown triangles are brown in KML's aabbggrr order, not light blue.
        Assert.DoesNotContain("<color>ffffC080</color>", strKml)
    End Sub

    <Fact>
    Public Sub AerialViewConstraintsWritesKmlFromTheService()
        Ui.Reset()
        Dim strDir = CopyData()
        Ui.PickFile(Path.Combine(strDir, "constraints.txt"))
        Ui.PickFile(Path.Combine(strDir, "comparison.txt"))
        Ui.Run(Sub() Ui.Main.mnuAViewConstraints.PerformClick())
        Dim strKml = File.ReadAllText(Path.Combine(strDir, "constraints.kml"))
        Assert.True(Ui.Messages.Count = 0, String.Join("/", Ui.Messages))
        ' Names from the service, RMS from the comparison file, remarks from the level lines.
        Assert.Contains("OAK (0.012)", strKml)
        Assert.Contains("K 21 (0.020)", strKml)
        Assert.Contains("L27650", strKml)
    End Sub

    <Fact>
    Public Sub LevelProjectsListsTheLinesOfEachPid()
        Ui.Reset()
        OpenProject()
        Ui.Run(Sub() Ui.Main.mnuViewLevelProj.PerformClick())
        Dim strText = ViewerText("Leveling Projects")
        Assert.Matches("HV1201  OAK +L12873, L27650, L33510", strText)
        Assert.Matches("HV1208  K 21 +L27650, L31244", strText)
    End Sub

    ''' <summary>Runs an update menu item in a fresh folder (as its support file path).</summary>
    Private Shared Function RunUpdate(mnu As Func(Of ToolStripMenuItem), Optional after As Action = Nothing) As String
        Dim strDir = CopyData()
        ' The folder holds the lists the program ships, as its support folder does.
        For Each strList In {"Contrib.dat", "Country.dat"} : File.Copy(Path.Combine(Ui.AppDir, strList), Path.Combine(strDir, strList)) : Next
        Dim strSupport = SupportFilePath
        Dim strCurDir = CurDir()
        Try
            Ui.Run(Sub()
                       ' GetInstData and GetRodData look in the current folder first.
                       ChDir(strDir)
                       SupportFilePath = strDir & "/"
                       mnu().PerformClick()
                       If after IsNot Nothing Then after()
                   End Sub)
        Finally
            SupportFilePath = strSupport
            ChDir(strCurDir)
            ' The updates reload the cached lists from the new files: reload the shipped ones.
            Ui.Run(Sub()
                       GetInstData("0", "", Nothing, "")
                       GetRodData("0", 0, "", "")
                   End Sub)
        End Try
        Return strDir
    End Function

    <Fact>
    Public Sub UpdateContribWritesTheAgencies()
        Ui.Reset()
        Dim strName As String = ""
        Dim strDir = RunUpdate(Function() Ui.Main.mnuUpDtContrib, Sub() strName = GetAgcyName("GMU"))
        Assert.True(Ui.Messages.Any(Function(m) m.StartsWith("Update complete!")), String.Join("/", Ui.Messages))
        ' Only the service lists GMU: the program's reader of the list finds it after the update.
        Assert.Equal("GEORGE MASON UNIVERSITY", strName)
        Assert.Contains("FUSGS  U.S. GEOLOGICAL SURVEY", File.ReadAllLines(Path.Combine(strDir, "Contrib.dat")))
    End Sub

    <Fact>
    Public Sub UpdateCountryWritesStatesAndCounties()
        Ui.Reset()
        Dim cboState As New ComboBox, cboCounty As New ComboBox
        Dim strDir = RunUpdate(Function() Ui.Main.mnuUpDtCountry, Sub()
                                                                      LoadComboRegion(cboState, "State", "US")
                                                                      LoadComboRegion(cboCounty, "County", "VI")
                                                                  End Sub)
        ' The Virgin Islands, the last state before Canada, have no counties: Canada is not one.
        Assert.Empty(cboCounty.Items)
        Assert.Contains("Update of country.dat file complete!", Ui.Messages)
        ' Only the service lists Texas: the state list the program loads (Setup, Data Set) holds it after the update.
        Assert.Contains("TX TEXAS", cboState.Items.Cast(Of String)())
        Dim arrLines = File.ReadAllLines(Path.Combine(strDir, "Country.dat"))
        Assert.Contains("RB*;VA VIRGINIA", arrLines)
        Assert.Contains(arrLines, Function(l) l.StartsWith("RC*;059 FAIRFAX"))
    End Sub

    <Fact>
    Public Sub UpdateInstKeepsTheFirstInstrumentFindable()
        Ui.Reset()
        Dim strInfo As String = "", strLast As String = "", strErr As String = "", dtObs As Date = Today
        RunUpdate(Function() Ui.Main.mnuUpdtInst, Sub()
                                                      GetInstData("0", strInfo, dtObs, strErr)
                                                      GetInstData("336201", strInfo, dtObs, strErr)
                                                      ' The last instrument of the list is found too.
                                                      GetInstData("866862", strLast, dtObs, strErr)
                                                  End Sub)
        Assert.Contains("Update of inst.dat file complete!", Ui.Messages)
        Assert.Equal("", strErr)
        Assert.StartsWith("000010*20*243336201", strInfo)
        Assert.Contains("853866862", strLast)
    End Sub

    <Fact>
    Public Sub UpdateRodsKeepsTheFirstRodFindable()
        Ui.Reset()
        Dim strErr As String = "", strRec As String = ""
        RunUpdate(Function() Ui.Main.mnuUpDtRods, Sub()
                                                      GetRodData("0", 0, strRec, strErr)
                                                      GetRodData("21430", 1, strRec, strErr)
                                                  End Sub)
        Assert.Contains("Update of rods.dat file complete!", Ui.Messages)
        Assert.Equal("", strErr)
        Assert.Equal("396", RodCode(1))
    End Sub
    <Fact>
    Public Sub UpdateProgramDownloadsTheLastListedFile()
        Ui.Reset()
        Dim strFile = Path.Combine(Ui.AppDir, "ReadMe.txt")
        If File.Exists(strFile) Then File.Delete(strFile)
        Ui.Run(Sub() Ui.Main.mnuUpdateProgram.PerformClick())
        ' update.txt lists ReadMe.txt as its only (so last) line.
        Assert.True(Ui.Messages.Contains("Supporting files updated."), String.Join("/", Ui.Messages))
        Assert.StartsWith("Melvolio release notes", File.ReadAllText(strFile))
    End Sub

    ''' <summary>The files the FTP stand-in stored in one remote folder (run.sh: $HOME/uploads).</summary>
    Private Shared Function Uploads(strFolder As String) As String()
        Dim strDir = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "uploads", strFolder)
        Return If(Directory.Exists(strDir), Directory.GetFiles(strDir), New String() {})
    End Function

    <Fact>
    Public Sub RegisterUploadsTheRegistration()
        Ui.Reset()
        Dim intBefore = Uploads("Register").Length
        Ui.Answer(Of frmRegister)(Sub(f)
                                      f.txtSubmitterName.Text = "Jo Surveyor"
                                      f.txtEmail.Text = "jo.surveyor@survey.example"
                                      f.OK_Button.PerformClick()
                                  End Sub)
        Ui.Run(Sub() Ui.Main.mnuHelpRegister.PerformClick())
        Dim arrFiles = Uploads("Register")
        Assert.True(arrFiles.Length = intBefore + 1, String.Join("/", Ui.Messages))
        Assert.Contains("Melvolio|Jo Surveyor|jo.surveyor@survey.example", File.ReadAllText(arrFiles.OrderBy(Function(f) File.GetLastWriteTime(f)).Last()))
        Assert.Equal("True", GetSetting("Melvolio", "Settings", "Registered"))
    End Sub

    <Fact>
    Public Sub TroubleReportUploadsTheReportWithItsFilesAndLastError()
        Ui.Reset()
        Dim strDir = CopyData()
        Dim intBefore = Uploads("Trouble").Length
        Ui.Run(Sub() SaveErrorInfo("Test failure", "while testing", "frmMain", "TroubleTest"))
        Ui.Answer(Of DlgTrouble)(Sub(f)
                                     f.txtSubmitterName.Text = "Jo Surveyor"
                                     f.txtEmail.Text = "jo.surveyor@survey.example"
                                     f.txtProblem.Text = "The project does not open."
                                     Ui.PickFile(Path.Combine(strDir, "web.hgz"))
                                     ' Posted, so the file dialog opens after this answer returns.
                                     f.BeginInvoke(New MethodInvoker(Sub()
                                                                         f.cmdProbFiles.PerformClick()
                                                                         f.OK_Button.PerformClick()
                                                                     End Sub))
                                 End Sub)
        Ui.Run(Sub() Ui.Main.mnuSendTroubleRpt.PerformClick())
        Assert.True(Ui.Messages.Contains("Trouble report sent."), String.Join("/", Ui.Messages))
        Dim strReport = File.ReadAllText(Uploads("Trouble").Single(Function(f) f.EndsWith("-trouble.txt") AndAlso File.ReadAllText(f).Contains("does not open")))
        Assert.Contains("Last error description: Test failure", strReport)
        Assert.Contains("Last error procedure: TroubleTest", strReport)
        ' The system information of Help > About > System Info.
        Assert.Contains("Computer Name: " & Environment.MachineName, strReport)
        Assert.Contains(Uploads("Trouble"), Function(f) f.EndsWith("-web.hgz"))
    End Sub
    <Fact>
    Public Sub LocusAndProposalOpenTheBrowserAtTheirPages()
        Ui.Reset()
        Dim strLocus As String = "", strProposal As String = "", strTyped As String = ""
        Ui.Run(Sub()
                   Ui.Main.mnuLocus.PerformClick()
                   strLocus = Melvolio.My.MyProject.Forms.frmBrowser.cboAddress.Text
                   Ui.Main.mnuProjProp.PerformClick()
                   strProposal = Melvolio.My.MyProject.Forms.frmBrowser.cboAddress.Text
                   ' An address typed without a scheme, then Enter.
                   Dim cbo = Melvolio.My.MyProject.Forms.frmBrowser.cboAddress
                   cbo.Text = New Uri(BaseUrl).Authority & "/locus/"
                   GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(cbo, {New KeyPressEventArgs(Chr(13))})
                   strTyped = cbo.Text
                   Melvolio.My.MyProject.Forms.frmBrowser.Close()
               End Sub)
        Assert.Equal(BaseUrl & "/locus/", strLocus)
        ' The window is still open: the second item must still go to its own page.
        Assert.Equal(BaseUrl & "/project_tracking/surveyproposal", strProposal)
        Assert.Equal("http://" & New Uri(BaseUrl).Authority & "/locus/", strTyped)
    End Sub

    ''' <summary>Clicks a button of the browser window with PIDs in its box.</summary>
    Private Shared Sub ClickBrowserButton(strPids As String, btn As Func(Of Button))
        Ui.Run(Sub()
                   Melvolio.My.MyProject.Forms.frmBrowser.Show()
                   Melvolio.My.MyProject.Forms.frmBrowser.txtPids.Text = strPids
                   btn().PerformClick()
                   ' Closed, as Mono leaves open windows disabled after a later dialog that hides itself.
                   Melvolio.My.MyProject.Forms.frmBrowser.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub BrowserPhotoButtonShowsThePhotosOfThePid()
        Ui.Reset()
        ClickBrowserButton("HV1201", Function() Melvolio.My.MyProject.Forms.frmBrowser.btnPhoto)
        Dim arrTitles As String() = Nothing
        Ui.Run(Sub()
                   Dim lstPhotos = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Name = "frmPhoto").ToList()
                   arrTitles = lstPhotos.Select(Function(f) f.Text).ToArray()
                   Assert.True(lstPhotos.All(Function(f) DirectCast(f.Controls(0), PictureBox).Image.Width = 320))
                   lstPhotos.ForEach(Sub(f) f.Close())
               End Sub)
        Assert.True(arrTitles.Length = 2, String.Join("/", Ui.Messages))
        Assert.Contains(arrTitles, Function(t) t.Contains("HV1201_2.JPG"))
    End Sub

    <Fact>
    Public Sub BrowserNeighborButtonListsTheMarksAround()
        Ui.Reset()
        ClickBrowserButton("HV1201", Function() Melvolio.My.MyProject.Forms.frmBrowser.btnNeighbor)
        Dim strText = ViewerText("Neighbors")
        Assert.Contains("OAK RM 1", strText)
        Assert.Contains("HV1213", strText)
        Assert.DoesNotContain("HV1301", strText)
    End Sub

    <Fact>
    Public Sub BrowserGoogleButtonWritesKmlOfTheMarkAndNeighbors()
        Ui.Reset()
        Dim strKml = gblAppDataFolder & "Dsdata.kml"
        If File.Exists(strKml) Then File.Delete(strKml)
        ClickBrowserButton("HV1206", Function() Melvolio.My.MyProject.Forms.frmBrowser.cmdGoogleView)
        ' Google Earth is absent: the job ends at the .kml, with the program's message.
        Assert.True(Ui.Messages.Any(Function(m) m.Contains("Unable to find GoogleEarth.exe")), String.Join("/", Ui.Messages))
        Dim strText = File.ReadAllText(strKml)
        Assert.Contains("H 21", strText)
        Assert.Contains("HV1201", strText)
    End Sub

    <Fact>
    Public Sub GooglePlotTellsTheCallerOfAMissingPosition()
        Dim strErr = ""
        Ui.Run(Sub() modGoogle.GooglePlot("HV1206", "H 21", "", "N", "", "W", strErr))
        Assert.Equal("Lat and Lon required!", strErr)
    End Sub
    ''' <summary>Shows text in an editor window, selects the PID in it and clicks one of its right-click items.</summary>
    Private Shared Sub EditorMenu(strPid As String, mnu As Func(Of frmEdit, ToolStripMenuItem))
        Ui.Run(Sub()
                   ViewFile("Marks: " & strPid & vbCrLf, False, 0, "Pid list", "P", False, False, False)
                   Dim frm = Application.OpenForms.OfType(Of frmEdit)().Last(Function(f) f.Text.Contains("Pid list"))
                   frm.txtEdit.Select(frm.txtEdit.Text.IndexOf(strPid), 6)
                   mnu(frm).PerformClick()
                   frm.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub EditorPhotoLinkShowsThePhoto()
        Ui.Reset()
        Dim strLink = BaseUrl & "/cgi-bin/get_image.prl?PROCESSING=get_image&PID=HV1206&filename=HV1206_1.JPG"
        Dim strTitle As String = ""
        Ui.Run(Sub()
                   ViewFile("Photo: " & strLink & vbCrLf, False, 0, "Photo link", "P", False, False, False)
                   Dim frm = Application.OpenForms.OfType(Of frmEdit)().Last(Function(f) f.Text.Contains("Photo link"))
                   GetType(frmEdit).GetMethod("txtEdit_LinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                       Invoke(frm, {frm.txtEdit, New LinkClickedEventArgs(strLink)})
                   frm.Close()
                   Dim frmPhoto = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.Name = "frmPhoto")
                   strTitle = frmPhoto.Text
                   frmPhoto.Close()
               End Sub)
        Assert.Equal("HV1206  HV1206_1.JPG", strTitle)
    End Sub

    <Fact>
    Public Sub EditorDownloadDatasheetsShowsTheSheet()
        Ui.Reset()
        Dim strDir = CopyData()
        ' The combined file goes to the folder last chosen for datasheets.
        SaveSetting("Melvolio", "Settings", "LastDatDirectory", strDir & "\")
        EditorMenu("HV1208", Function(f) f.mnuDSbyPID)
        Dim strText = ViewerText("Datasheet(s)")
        Assert.Contains("DESIGNATION -  K 21", strText)
        Assert.Contains("L27650, L31244", strText)
        Assert.Contains("DESIGNATION -  K 21", File.ReadAllText(Path.Combine(strDir, "Datasheets.dat")))
    End Sub

    <Fact>
    Public Sub EditorParentTextShowsTheParentsHistory()
        Ui.Reset()
        EditorMenu("HV1202", Function(f) f.mnuParentText)
        Dim strText = ViewerText("Historical Text")
        ' OAK RM 1's parent is OAK (HV1201), recovered in 1991 and 2004.
        Assert.Contains("HV1201", strText)
        Assert.Contains("GPS OBSERVATIONS TAKEN", strText)
    End Sub

    <Fact>
    Public Sub EditorNeighborsListsTheMarksAround()
        Ui.Reset()
        ' The radius prompt (an input box): 12 km reaches TYSON, 9.9 km away.
        Ui.Answer(Function(f) f.Text = "Neighbor List by PID",
                  Sub(f)
                      Dim txt = f.Controls.Cast(Of Control)().SelectMany(Function(c) c.Controls.Cast(Of Control)().Concat({c})).OfType(Of TextBox)().First()
                      txt.Text = "12000"
                      Ui.ClickButton(f, "OK")
                  End Sub)
        EditorMenu("HV1210", Function(f) f.mnuNeigbor)
        Dim strText = ViewerText("Neighbor Report")
        Assert.Contains("CHAIN BRIDGE", strText)
        Assert.Contains("HV1211", strText)
    End Sub

    <Fact>
    Public Sub EditorPlotByPidWritesKml()
        Ui.Reset()
        Dim strKml = gblAppDataFolder & "AllByPids.kml"
        If File.Exists(strKml) Then File.Delete(strKml)
        EditorMenu("HV1211", Function(f) f.mnuPlotByPid)
        Assert.True(Ui.Messages.Any(Function(m) m.Contains("Unable to find GoogleEarth.exe")), String.Join("/", Ui.Messages))
        Dim strText = File.ReadAllText(strKml)
        Assert.Contains("TYSON", strText)
        Assert.Contains("HV1211", strText)
    End Sub

    <Fact>
    Public Sub ResetFormFillsTheOriginalMarkFromItsPid()
        Ui.Reset()
        Dim strDir = CopyData()
        Dim strDesig As String = "", strElev As String = ""
        Ui.PickFile(Path.Combine(strDir, "reset.hgz88"))
        Ui.Answer(Of frmRstGenInfo)(Sub(f)
                                        f.txtOrigPID.Text = "HV1208"
                                        GetType(frmRstGenInfo).GetMethod("txtOrigPID_Leave", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                                            Invoke(f, {f.txtOrigPID, EventArgs.Empty})
                                        strDesig = f.txtOrigDesignation.Text
                                        strElev = f.txtOrigElev.Text
                                        f.Close()
                                    End Sub)
        Ui.Run(Sub() Ui.Main.mnuFileNewRst.PerformClick())
        Assert.Equal("K 21", strDesig)
        Assert.Equal("121.0760", Trim(strElev))
    End Sub

    <Fact>
    Public Sub CheckVertObsFlagsUnregisteredEquipment()
        Ui.Reset()
        OpenProject()
        Ui.Press("Northfield Headquarters", "Yes")
        Ui.Run(Sub() Ui.Main.mnuChkVObs.PerformClick())
        Dim strText = ViewerText("Errors and Warnings")
        ' Rod 28108 is not in the service's equipment list; instrument 471503 and rod 28107 are.
        Assert.Contains("Rod serial number 28108 Not in", strText)
        Assert.DoesNotContain("serial number 28107 Not in", strText)
        Assert.DoesNotContain("serial number 471503 Not in", strText)
    End Sub

    ''' <summary>
    ''' The JSON records (clsMarkData, clsNeighbor41, clsMultineighbor, clsImageData, clsNCAT) read the
    ''' service's replies through the program's own readers.
    ''' </summary>
    <Fact>
    Public Sub JsonRecordsReadTheServiceReplies()
        Ui.Reset()
        Dim arrPids = {"HV1201", "HV1213"}, arrData(0) As String, arrNbrs(0) As String, arrMulti(0) As String, arrPhotos(0) As String
        Dim strErr1 = "", strErr2 = "", strErr3 = "", strErr4 = "", strErr5 = "", strLat = "", strLon = ""
        Ui.Run(Sub()
                   GetIDBDataForAllJson(arrPids, arrData, gblTimeOut, strErr1, False)
                   GetNeighborJSON("385012.34561", "0771805.12345", arrNbrs, gblTimeOut, strErr2)
                   GetNeighborsForAllJSON({"385012.34561"}, {"0771805.12345"}, arrMulti, strErr3, False)
                   GetIntPhotoListForAll({"HV1201", "HV1206"}, arrPhotos, gblTimeOut, strErr4, False)
                   NCAT2783ForOne("N385012.00000", "W0771806.00000", strLat, strLon, strErr5)
               End Sub)
        Assert.Equal({"", "", "", "", ""}, {strErr1, strErr2, strErr3, strErr4, strErr5})
        Dim arrOak = Split(arrData(0), "|")
        Assert.Equal({"OAK", "HV1201", "N385012.34561", "W0771805.12345"}, {arrOak(2), arrOak(4), arrOak(31), arrOak(32)})
        Assert.Equal("FAIRFAX CH", Split(arrData(1), "|")(2))
        ' A blank entry in the list: the service sends one record fewer than the block held.
        Dim arrGapData(0) As String, strErr7 = ""
        Ui.Run(Sub() GetIDBDataForAllJson({"HV1201", "", "HV1213"}, arrGapData, gblTimeOut, strErr7, False))
        Assert.Equal("", strErr7)
        Assert.Contains(arrGapData, Function(l) l IsNot Nothing AndAlso l.Contains("|FAIRFAX CH|"))
        Assert.Contains(arrNbrs, Function(n) n.Contains("HV1202") AndAlso n.Contains("OAK RM 1"))
        Assert.Contains("HV1203", arrMulti(0))
        ' A position without a latitude is not sent; the next one still gets its own neighbors.
        Dim arrGap(0) As String, strErr6 = ""
        Ui.Run(Sub() GetNeighborsForAllJSON({"385012.34561", "", "390512.00000"}, {"0771805.12345", "", "0765230.00000"}, arrGap, strErr6, False))
        Assert.Equal("", strErr6)
        Assert.True(String.IsNullOrEmpty(arrGap(1)), arrGap(1))
        Assert.Contains("AB1235", arrGap(2))
        Assert.Contains("HV1206||2016-08-14||HV1206_1.JPG", arrPhotos)
        Assert.Equal(3, arrPhotos.Length)
        ' NAD 27 to NAD 83 moves this position a fraction of a second north and about a second east.
        Assert.StartsWith("N385012.1", strLat)
        Assert.StartsWith("W0771804.8", strLon)
    End Sub

    <Fact>
    Public Sub TroubleReportAttachesAScreenshotAndKeepsCheckedText()
        Ui.Reset()
        Ui.Answer(Of DlgTrouble)(Sub(f)
                                     f.txtSubmitterName.Text = "Jo Surveyor"
                                     f.txtProblem.Text = "The plot window stays blank."
                                     f.BeginInvoke(New MethodInvoker(Sub()
                                                                         f.btnScreenShot.PerformClick()
                                                                         ' Word is a host program: its stand-in leaves the text as it is.
                                                                         f.btnChkSpell.PerformClick()
                                                                         f.OK_Button.PerformClick()
                                                                     End Sub))
                                 End Sub)
        Ui.Run(Sub() Ui.Main.mnuSendTroubleRpt.PerformClick())
        Assert.True(Ui.Messages.Contains("Trouble report sent."), String.Join("/", Ui.Messages))
        Dim strReport = File.ReadAllText(Uploads("Trouble").Single(Function(f) f.EndsWith("-trouble.txt") AndAlso File.ReadAllText(f).Contains("stays blank")))
        Assert.Contains("Description of problem: The plot window stays blank.", strReport)
        Dim strShot = Uploads("Trouble").Single(Function(f) f.EndsWith("-Screenshot0.png"))
        Assert.Equal(&H89, File.ReadAllBytes(strShot)(0))
    End Sub
End Class
