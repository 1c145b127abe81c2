''' <summary>Create, Edit and View menu jobs, run through their menu items on a project copied from data/cev.</summary>
Public Class CreateEditViewTests
    ''' <summary>Copies data/cev to a fresh folder and opens cev.hgz through File > Open.</summary>
    Private Function OpenProject() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "cev" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(dir)
        For Each f In Directory.GetFiles(Path.Combine(Ui.AppDir, "data", "cev"))
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        Ui.Reset()
        Ui.PickFile(Path.Combine(dir, "cev.hgz"))
        Ui.PickFile(Path.Combine(dir, "cev.des"))
        Ui.Run(Sub() Ui.Main.mnuFileOpenHgz.PerformClick())
        Return dir
    End Function

    ''' <summary>Answers frmAbstract with marks 0001 to 0003 and a start elevation.</summary>
    Private Sub AnswerAbstract()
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
    End Sub
End Class
