' Acts as a modal choice dialog that reports its result through Tag. OK stores the last character
' of the first checked radio button's name, and Cancel or Escape store an empty string. The
' window's location and size are restored on load and saved when it closes.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports VB = Microsoft.VisualBasic

Friend Class dlgOptions
	
	
	Private Sub btnCancel_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
		Me.Tag = ""
		' Close on a modal form only hides it, so the caller can still read Tag.
		Me.Close()
	End Sub
	
    Private Sub dlgOptions_KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            Me.Tag = ""
            Me.Close()
        End If
    End Sub
	
    Private Sub dlgOptions_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadFormLocationSize(Me)
    End Sub
	
	
	Private Sub OKButton_Click(ByVal Sender As Object, ByVal eventArgs As EventArgs) Handles OKButton.Click
		Dim RAControl As Control
		
		For	Each RAControl In Me.Controls
			If TypeOf RAControl Is RadioButton Then
				If DirectCast(RAControl, RadioButton).Checked Then
					' A button named, for example, optMode3 gives Tag the value "3".
					Me.Tag = VB.Right(RAControl.Name, 1)
					Exit For
				End If
			End If
		Next RAControl
		
		' If no radio button is checked, Tag keeps whatever value it held before.
		Me.Close()
	End Sub
	
    Private Sub dlgOptions_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' This runs for OK, Cancel and Escape alike, because each of them goes through Close.
        SaveFormLocationSize(Me)
    End Sub
End Class
