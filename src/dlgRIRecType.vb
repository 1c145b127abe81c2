' A dialog that hands the chosen record type back to its caller through the form's Tag, as a
' two-letter code on OK or an empty string on Cancel or Escape.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class dlgRIRecType
	Inherits System.Windows.Forms.Form
	
	Private Sub Cancel_Button_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
		Me.Tag = "" ' disallow RILoad
		Me.Close()
    End Sub
	
	Private Sub dlgRIRecType_KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			'cancel
			Me.Tag = ""
			Me.Close()
		ElseIf e.KeyCode = System.Windows.Forms.Keys.F1 Then 
            ' F1 opens the help file in the application's folder at the RILoad topic.
            System.Windows.Forms.Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Melvolio.chm", System.Windows.Forms.HelpNavigator.Topic, "RILoad.htm")
        End If

    End Sub
	
	Private Sub dlgRIRecType_Load(ByVal Sender As Object, ByVal e As EventArgs) Handles MyBase.Load

		Call LoadFormLocationSize(Me)
	End Sub
	
	Private Sub OKButton_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click

        ' The options are tested in order, so the first checked one wins.
        If optII.Checked Then
            Me.Tag = "II"
        ElseIf optRC.Checked Then
            Me.Tag = "RC"
        ElseIf optRI.Checked Then
            Me.Tag = "RI"
        ElseIf optRO.Checked Then
            Me.Tag = "RO"
        Else
            ' When none of the four listed options is checked, the result falls through to TX.
            Me.Tag = "TX"
        End If

        ' Close on a modal form only hides it, so the form and its Tag stay readable by the caller.
        Me.Close()

    End Sub
End Class
