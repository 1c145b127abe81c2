''' <summary>Dialogs that end themselves must leave the main window usable.</summary>
Public Class DialogCloseTests
    <Fact>
    Public Sub AbstractLeavesMainWindowEnabled()
        ' A fresh folder for each run, named from eight hex digits of a new GUID, so the abstract
        ' this test writes never meets a sample.abs from an earlier run.
        Dim dir = Path.Combine(Path.GetTempPath(), "dlgc" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(dir)
        For Each f In {"sample.hgz", "sample.des"}
            File.Copy(Path.Combine(Ui.AppDir, "data", "sample", f), Path.Combine(dir, f))
        Next
        Ui.Reset()
        ' The main window is enabled before the job starts, so a disabled window at the end can
        ' only come from the abstract job.
        Ui.Run(Sub() Ui.Main.Enabled = True)
        Ui.PickFile(Path.Combine(dir, "sample.hgz"))
        Ui.PickFile(Path.Combine(dir, "sample.des"))
        Ui.Run(Sub() Ui.Main.mnuFileOpenHgz.PerformClick())
        CreateEditViewTests.AnswerAbstract()
        Ui.Run(Sub() Ui.Main.mnuCreateAbs.PerformClick())
        Dim blnEnabled As Boolean
        Ui.Run(Sub()
                   blnEnabled = Ui.Main.Enabled
                   ' The modeless viewer of the abstract is closed as its File > Close would.
                   For Each v In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Name = "frmViewIt").ToList()
                       DirectCast(v, Melvolio.frmEdit).mnuCloseEditor.PerformClick()
                   Next
               End Sub)
        ' The collected messages form the failure text, so a missing abstract shows what the job
        ' reported instead.
        Assert.True(File.Exists(Path.Combine(dir, "sample.abs")), String.Join("/", Ui.Messages))
        Assert.True(blnEnabled, "frmAbstract left the main window disabled")
    End Sub
End Class
