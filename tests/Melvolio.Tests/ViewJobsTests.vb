''' <summary>The View menu jobs, run through their menu items on the sample project.</summary>
Public Class ViewJobsTests
    ''' <summary>
    ''' Opens a copy of the sample project (with the view files made beside it, in the layouts
    ''' their Create jobs write) through File > Open, and hands back its folder.
    ''' </summary>
    Private Shared Function OpenSample() As String
        ' Each call gets its own folder (a GUID in "N" form is 32 hex digits without hyphens), so
        ' a test that deletes a file leaves the other tests' copies whole.
        Dim dir = Path.Combine("/tmp", "melvview" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        ' "view" is copied after "sample" with overwrite on, so a file name present in both
        ' folders ends up with the "view" copy.
        For Each d In {"sample", "view"}
            For Each f In Directory.GetFiles(Path.Combine(Ui.AppDir, "data", d))
                File.Copy(f, Path.Combine(dir, Path.GetFileName(f)), True)
            Next
        Next
        FileJobsTests.OpenHgz(Path.Combine(dir, "sample.hgz"), Path.Combine(dir, "sample.des"))
        Return dir
    End Function

    ''' <summary>Clicks the View menu item and hands back the text of the viewer it opened.</summary>
    Private Shared Function View(item As Func(Of ToolStripMenuItem), caption As String) As String
        ' The text stays Nothing when no window has exactly this caption, and the assertion below
        ' then fails with the recorded messages.
        Dim text As String = Nothing
        Ui.Run(Sub()
                   ' The click runs the job on the UI thread before the lookup; the newest
                   ' matching viewer is read, then closed so a later test cannot pick up this one.
                   item().PerformClick()
                   Dim v = Application.OpenForms.OfType(Of Melvolio.frmEdit)().LastOrDefault(Function(f) f.Text = caption)
                   If v IsNot Nothing Then
                       text = v.txtEdit.Text
                       v.Close()
                   End If
               End Sub)
        ' Joining the messages shows why no viewer opened, for example a "File not found!" box
        ' that Ui's timer answered.
        Assert.True(text IsNot Nothing, "no viewer: " & String.Join(" | ", Ui.Messages))
        Return text
    End Function

    ''' <summary>The lines of a data file as the viewer shows them.</summary>
    Private Shared Function Lines(dir As String, name As String) As String
        ' The expected text has CRLF turned into LF, so "a\r\nb" becomes "a\nb" to match the
        ' viewer's text.
        Return File.ReadAllText(Path.Combine(dir, name)).Replace(vbCrLf, vbLf)
    End Function

    <Fact>
    Public Sub ViewAbstractShowsAbs()
        ' Clears queued answers and recorded messages left by earlier tests.
        Ui.Reset()
        Dim dir = OpenSample()
        Assert.Equal(Lines(dir, "sample.abs"), View(Function() Ui.Main.mnuViewAbs, "Abstract"))
    End Sub

    <Fact>
    Public Sub ViewAdjBmsShowsBms()
        Ui.Reset()
        Dim dir = OpenSample()
        Assert.Equal(Lines(dir, "sample.bms"), View(Function() Ui.Main.mnuViewBms, "Bench Marks"))
    End Sub

    <Fact>
    Public Sub ViewBokShowsBok()
        Ui.Reset()
        Dim dir = OpenSample()
        Assert.Equal(Lines(dir, "sample.bok"), View(Function() Ui.Main.mnuViewBok, "Bok File"))
    End Sub

    <Fact>
    Public Sub ViewErrorFileShowsPickedErr()
        Ui.Reset()
        Dim dir = OpenSample()
        ' Queued before the click, so the file dialog the job opens is answered by Ui's timer once
        ' it has been shown for half a second.
        Ui.PickFile(Path.Combine(dir, "sample_abs.err"))
        Assert.Equal(Lines(dir, "sample_abs.err"), View(Function() Ui.Main.mnuViewErr, "Errors"))
    End Sub

    <Fact>
    Public Sub ViewNeighborsAndSegmentsShowAbstractTempFiles()
        Ui.Reset()
        Dim dir = OpenSample()
        For Each n In {"Neighbors.tmp", "Segments.tmp"}
            ' The test expects these two views to read their files from gblAppDataFolder, so the
            ' copies are placed there rather than beside the project.
            File.Copy(Path.Combine(dir, n), Melvolio.gblAppDataFolder & n, True)
        Next
        Assert.Equal(Lines(dir, "Neighbors.tmp"), View(Function() Ui.Main.mnuViewNeighbors, "Neighbors"))
        Assert.Equal(Lines(dir, "Segments.tmp"), View(Function() Ui.Main.mnuViewSegments, "Segments"))
    End Sub

    <Fact>
    Public Sub ViewNmoShowsNmo()
        Ui.Reset()
        Dim dir = OpenSample()
        Assert.Equal(Lines(dir, "sample.nmo"), View(Function() Ui.Main.mnuViewNMO, "New Minus Old"))
    End Sub

    <Fact>
    Public Sub ViewRILoadShowsScript()
        Ui.Reset()
        Dim dir = OpenSample()
        Assert.Equal(Lines(dir, "sampleRI.txt"), View(Function() Ui.Main.mnuViewRILD, "RI Load File"))
    End Sub

    <Fact>
    Public Sub ViewRunningListShowsRlst()
        Ui.Reset()
        Dim dir = OpenSample()
        Assert.Equal(Lines(dir, "sample.rlst"), View(Function() Ui.Main.mnuViewRunList, "Running List"))
    End Sub

    <Fact>
    Public Sub ViewStatisticsShowsStt()
        Ui.Reset()
        Dim dir = OpenSample()
        Assert.Equal(Lines(dir, "sample.stt"), View(Function() Ui.Main.mnuViewStats, "Statistics"))
    End Sub

    <Fact>
    Public Sub ViewOfMissingFileSaysNotFound()
        Ui.Reset()
        Dim dir = OpenSample()
        File.Delete(Path.Combine(dir, "sample.nmo"))
        ' Visible viewers are counted first because earlier tests may have left some open; an
        ' unchanged count afterwards shows the job opened none.
        Dim before = Application.OpenForms.OfType(Of Melvolio.frmEdit)().Count(Function(f) f.Visible)
        ' Clicked directly instead of through View, because no viewer should appear; the not-found
        ' box is recorded in Ui.Messages.
        Ui.Run(Sub() Ui.Main.mnuViewNMO.PerformClick())
        Assert.Contains(Ui.Messages, Function(m) m.Contains("File not found!"))
        Assert.Equal(before, Application.OpenForms.OfType(Of Melvolio.frmEdit)().Count(Function(f) f.Visible))
    End Sub
End Class
