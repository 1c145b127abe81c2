''' <summary>Translate and Check menu jobs, run through their menu items on raw files in data/trans.</summary>
Public Class TranslateCheckTests
    ''' <summary>Copies data/trans and the sample project to a fresh folder and hands it back.</summary>
    Private Function NewDir() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "trans" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(dir)
        For Each sub1 In {"trans", "sample"}
            For Each f In Directory.GetFiles(Path.Combine(Ui.AppDir, "data", sub1))
                File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
            Next
        Next
        Ui.Reset()
        Return dir
    End Function

    ''' <summary>Opens the copied sample project through File > Open.</summary>
    Private Sub OpenProject(dir As String, Optional name As String = "sample.hgz")
        Ui.PickFile(Path.Combine(dir, name))
        Ui.Run(Sub() Ui.Main.mnuFileOpenHgz.PerformClick())
    End Sub

    ''' <summary>Answers the .lvl defaults dialog with order 1, class 2, zone R and Celsius.</summary>
    Private Sub AnswerDefaults()
        Ui.Answer(Of Melvolio.dlglvldefaults)(Sub(f)
                                                  f.txtOrder.Text = "1"
                                                  f.txtClass.Text = "2"
                                                  f.cboTimeZone.Text = "R"
                                                  f.cboTempScale.Text = "C"
                                                  f.cboUnits.Text = "CM"
                                                  f.cboColApp.Text = "Y"
                                                  f.OKButton.PerformClick()
                                              End Sub)
    End Sub

    ''' <summary>The lines of a written file that start with the record letter.</summary>
    Private Function Records(file1 As String, letter As String) As List(Of String)
        Assert.True(File.Exists(file1), file1 & " missing: " & String.Join("/", Ui.Messages))
        Return File.ReadAllLines(file1).Where(Function(l) l.StartsWith(letter)).ToList()
    End Function

    <Fact>
    Public Sub LeicaXmlWritesYymmddDates()
        ' Its instrument, 338120, is inst.dat's last line.
        Dim dir = NewDir()
        Ui.PickFile(Path.Combine(dir, "leica.xml"))
        AnswerDefaults()
        Ui.Run(Sub() Ui.Main.mnuTransXML.PerformClick())
        Dim lvl = Path.Combine(dir, "leica.lvl")
        Assert.Equal("240315", Mid(Records(lvl, "C")(0), 21, 6))
        Assert.Equal("240315", Mid(Records(lvl, "B")(0), 57, 6))
        Assert.Equal("338120", Trim(Mid(Records(lvl, "I")(0), 7, 8)))
        Assert.Equal("B JDS", Left(Records(lvl, "B")(0), 5))
        Assert.Single(Records(lvl, "S"))
        Assert.Single(Records(lvl, "E"))
    End Sub

    <Fact>
    Public Sub UnixToDosGoesOnAfterARefusedFile()
        Dim dir = NewDir()
        File.WriteAllText(Path.Combine(dir, "a.txt"), "one" & vbLf & "two" & vbLf)
        ' Two files picked: the project's .des (refused) first, then a Unix text file.
        Ui.PickFile("""" & Path.Combine(dir, "sample.des") & """ """ & Path.Combine(dir, "a.txt") & """")
        Ui.Run(Sub() Ui.Main.mnuUnixToDos.PerformClick())
        Assert.Contains("1 file(s) converted to DOS.", Ui.Messages)
        Assert.Equal("one" & vbCrLf & "two" & vbCrLf, File.ReadAllText(Path.Combine(dir, "a.txt")))
    End Sub
End Class
