Imports Melvolio

''' <summary>
''' The web jobs (WebTools, Update, Register, Trouble Report and the other look-ups) against the
''' stand-in web service and FTP server that tests/run.sh starts on 127.0.0.1:8080 and 2121.
''' The project data/web/web.hgz holds the stand-in's marks HV1201 (OAK), HV1206 (H 21) and HV1208 (K 21).
''' </summary>
Public Class WebJobsTests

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

End Class
