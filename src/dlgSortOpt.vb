''' <summary>
''' A dialog that offers seven sort options. The caller reads Option1 to see which option is
''' checked, and reads the form's Tag to learn whether the user accepted. Load restores the saved
''' position and size, then fills Option1 in control order, so item 1 of the 1-based collection is
''' Option1_0.
''' </summary>
Friend Class dlgSortOpt
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Stays empty until Load runs.
    ''' </summary>
    Public Option1 As New Collection

    Private Sub Cancel_Button_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.Tag = ""
        Me.Close()
    End Sub

    Private Sub dlgSortOpt_KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown


        ' Escape works the same as Cancel.
        If e.KeyCode = Keys.Escape Then
            Me.Tag = ""
            Me.Close()
        ElseIf e.KeyCode = Keys.F1 Then
            ' F1 opens the Runlist topic of the help file that sits beside the executable.
            System.Windows.Forms.Help.ShowHelp(CType(Me, System.Windows.Forms.Control), My.Application.Info.DirectoryPath & "\Melvolio.chm", System.Windows.Forms.HelpNavigator.Topic, "Runlist.htm")
        End If

    End Sub

    Private Sub dlgSortOpt_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call LoadFormLocationSize(Me)

        Option1.Add(Option1_0)
        Option1.Add(Option1_1)
        Option1.Add(Option1_2)
        Option1.Add(Option1_3)
        Option1.Add(Option1_4)
        Option1.Add(Option1_5)
        Option1.Add(Option1_6)
    End Sub

    Private Sub OKButton_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' Tag "Okay" marks acceptance, and Cancel and Escape clear it. Close only hides the modal form, so the
        ' caller can still read the checked option.
        Me.Tag = "Okay"
        Me.Close()
    End Sub
End Class
