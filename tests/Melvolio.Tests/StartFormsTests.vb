''' <summary>The start's settings files (frmSetup), File > Recent (MRUManager) and the key filters.</summary>
Public Class StartFormsTests
    <Fact>
    Public Sub FirstStartWritesTheSettingsFilesThroughSetup()
        Ui.Start()
        Ui.Reset()
        Dim ini = Path.Combine(Ui.AppDir, "Melvolio.ini")
        Dim defaults = Path.Combine(Ui.AppDir, "Defaults.txt")
        Dim iniText = File.ReadAllText(ini)
        Dim defaultsText = File.ReadAllText(defaults)
        Try
            File.Delete(ini)
            File.Delete(defaults)
            Ui.Answer(Of Melvolio.frmSetup)(Sub(f) f.cmdOK.PerformClick())
            Dim msg As String = ""
            ' The start's own check: a missing Melvolio.ini or Defaults.txt opens the setup dialog.
            Ui.Run(Sub() Ui.Main.CheckLoadFiles(msg))
            Assert.Equal("", msg)
            Assert.Contains("Files created/changed", Ui.Messages)
            Dim lines = File.ReadAllLines(ini)
            Assert.Contains(lines, Function(l) l.StartsWith("Support File Path="))
            Assert.Contains(lines, Function(l) l.StartsWith("Base URL=") AndAlso l.Length > 9)
            Assert.Contains(lines, Function(l) l.StartsWith("Base FTP=") AndAlso l.Length > 9)
            Assert.Contains(File.ReadAllLines(defaults), Function(l) l.StartsWith("Ellipsoid a=6378137"))
            ' From the menu the dialog shows the defaults in force: Cancel leaves Defaults.txt as
            ' it is, and OK with only the units changed keeps the others.
            File.WriteAllText(defaults, defaultsText)
            Ui.Run(Sub() Ui.Main.CheckLoadFiles(msg))
            Ui.Answer(Of Melvolio.frmSetup)(Sub(f) f.cmdCancel.PerformClick())
            Ui.Run(Sub() Ui.Main.mnuChgProgDefaults.PerformClick())
            Assert.Equal(defaultsText, File.ReadAllText(defaults))
            Ui.Answer(Of Melvolio.frmSetup)(Sub(f)
                                                 f.cboDistUnits.Text = "FEET"
                                                 f.cmdOK.PerformClick()
                                             End Sub)
            Ui.Run(Sub() Ui.Main.mnuChgProgDefaults.PerformClick())
            lines = File.ReadAllLines(defaults)
            For Each l In {"Units=FEET", "Country=US", "State=MD", "Group=A", "Agency=MDOT", "NewMarkCat=D", "NewMarkType=DB"}
                Assert.Contains(l, lines)
            Next
        Finally
            File.WriteAllText(ini, iniText)
            File.WriteAllText(defaults, defaultsText)
            ' The program reads its defaults back, so later tests find them as they were.
            Ui.Run(Sub() Ui.Main.CheckLoadFiles(""))
        End Try
    End Sub

    ''' <summary>Clicks a File > Recent item as a mouse click does: mnuRecent raises DropDownItemClicked.</summary>
    Private Shared Sub RecentClicked(item As ToolStripItem)
        GetType(ToolStripDropDownItem).GetMethod("OnDropDownItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Ui.Main.mnuRecent, {New ToolStripItemClickedEventArgs(item)})
    End Sub

    <Fact>
    Public Sub RecentFileIsListedReopenedAndRemoved()
        Ui.Reset()
        Dim dir = Path.Combine("/tmp", "melvrecent" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim hgz = Path.Combine(dir, "recent.hgz")
        Dim bbk = Path.Combine(dir, "proj.bbk")
        File.Copy(Path.Combine(Ui.AppDir, "data", "file", "proj.bbk"), bbk)
        ' File > New > .hgz lists the new file with its description file.
        Ui.PickFile(hgz)
        Ui.PickFile(bbk)
        Ui.Answer(Of Melvolio.frmDataSet)(Sub(f) f.cmdOkay.PerformClick())
        Ui.Run(Sub() Ui.Main.mnuFileNewHgz.PerformClick())
        Dim item As ToolStripItem = Nothing
        Ui.Run(Sub()
                   item = Ui.Main.mnuRecent.DropDownItems(0)
                   Assert.Equal(hgz & " | " & bbk, item.Text)
                   Assert.Equal("Clear list", Ui.Main.mnuRecent.DropDownItems(Ui.Main.mnuRecent.DropDownItems.Count - 1).Text)
                   Ui.Main.Text = ""
               End Sub)
        ' Reopened from the list, as a click on the item does, with its description file.
        Ui.Run(Sub() RecentClicked(item))
        Ui.Run(Sub() Assert.EndsWith(hgz, Ui.Main.Text))
        ' A file that is gone is taken off the list.
        File.Delete(hgz)
        Ui.Reset()
        Ui.Run(Sub() RecentClicked(Ui.Main.mnuRecent.DropDownItems(0)))
        Assert.Contains("File not found!", Ui.Messages)
        Ui.Run(Sub() Assert.DoesNotContain(Ui.Main.mnuRecent.DropDownItems.Cast(Of ToolStripItem)(), Function(i) i.Text = hgz))
    End Sub

    ''' <summary>The key as the field receives it after the filter, or Nothing when it is refused.</summary>
    Private Shared Function Key(c As Char, flag As Short) As String
        Dim e As New KeyPressEventArgs(c)
        Melvolio.modWriteDesc.CheckKeyPress(e, flag)
        Return If(e.Handled, Nothing, e.KeyChar.ToString())
    End Function

    <Fact>
    Public Sub KeyFiltersAcceptAndRefuseTheKeysOfTheirFields()
        ' frmDataSet: dates and orders; coordinates; job code and agency; state and COP; COP name.
        Assert.Equal("7", Key("7"c, Melvolio.CheckType.DigitsOnly))
        Assert.Null(Key("."c, Melvolio.CheckType.DigitsOnly))
        Assert.Equal("-", Key("-"c, Melvolio.CheckType.DigitsWDecimalSign))
        Assert.Equal(".", Key("."c, Melvolio.CheckType.DigitsWDecimalSign))
        Assert.Null(Key("a"c, Melvolio.CheckType.DigitsWDecimalSign))
        Assert.Equal("A", Key("a"c, Melvolio.CheckType.LettersAndDigits))
        Assert.Equal("5", Key("5"c, Melvolio.CheckType.LettersAndDigits))
        Assert.Null(Key("."c, Melvolio.CheckType.LettersAndDigits))
        Assert.Equal("B", Key("b"c, Melvolio.CheckType.LettersOnly))
        Assert.Null(Key("5"c, Melvolio.CheckType.LettersOnly))
        Assert.Equal(",", Key(","c, Melvolio.CheckType.AllChar))
        Assert.Null(Key("@"c, Melvolio.CheckType.AllChar))
        ' frmRstGenInfo: years; elevations; PID; hemisphere; names; project title.
        Assert.Equal("1", Key("1"c, Melvolio.ValidationType.V_Integer_Positive))
        Assert.Null(Key("-"c, Melvolio.ValidationType.V_Integer_Positive))
        Assert.Equal(".", Key("."c, Melvolio.ValidationType.V_Numeric_Decimal))
        Assert.Null(Key("x"c, Melvolio.ValidationType.V_Numeric_Decimal))
        Assert.Equal("A", Key("a"c, Melvolio.ValidationType.V_NumberUpper))
        Assert.Equal("N", Key("n"c, Melvolio.ValidationType.V_Alphabetic))
        Assert.Null(Key("1"c, Melvolio.ValidationType.V_Alphabetic))
        Assert.Equal("&", Key("&"c, Melvolio.ValidationType.V_CharacterSpace))
        Assert.Null(Key("'"c, Melvolio.ValidationType.V_NoQuotes))
        Assert.Null(Key(""""c, Melvolio.ValidationType.V_NoQuotes))
        Assert.Equal("?", Key("?"c, Melvolio.ValidationType.V_Any))
    End Sub
End Class
