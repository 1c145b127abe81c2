''' <summary>
''' Displays text in a box that fills the form, restores and saves the form's position and size, and
''' reports the choice through Tag: "Okay" or empty.
''' </summary>
Friend Class frmRptData
	Inherits System.Windows.Forms.Form

	Private Sub frmRptData_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Pairs with the restore in Load, so the next opening reuses this placement.
        modFormUtil.SaveFormLocationSize(Me)
	End Sub

	Private Sub frmRptData_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        modFormUtil.LoadFormLocationSize(Me)
    End Sub
    Private Sub frmRptData_Resize(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' Keeps the box flush with the client area on every resize.
        With txtData
            .Width = Me.ClientRectangle.Width
            .Height = Me.ClientRectangle.Height
            .Top = 0
            .Left = 0
        End With
    End Sub
	Public Sub mnuCancel_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles mnuCancel.Click
		' An empty Tag tells the caller the user cancelled.
		Me.Tag = ""
		OldtxtData.Text = ""
		Me.Close()
	End Sub

    Public Sub mnuOkay_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles mnuOkay.Click
        ' The caller reads Tag for the choice; Close on a modal form only hides it, so txtData
        ' stays readable afterwards.
        Me.Tag = "Okay"
        Me.Close()
    End Sub
End Class
