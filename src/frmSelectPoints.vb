Friend Class frmSelectPoints
    Inherits System.Windows.Forms.Form
    '
    '*********************************************************************************************
    '*
    '*    Form Name: frmSelectPoints
    '*
    '*
    '*    Description: This form allows the user to select points and then press a viewing command
    '*                  button to display the coordinates of the selected points.
    '*
    '*
    '*    Modification History:
    '*
    '*    Date      Reason
    '*    11/01/06  Original
    '*    10/31/07  Changed form skin
    '*
    '*********************************************************************************************

    Private Sub CmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Close on a modal form only hides it, so the caller can read Tag after the dialog
        ' returns.
        Me.Close()
        Me.Tag = "Canceled"
    End Sub

    Private Sub CmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        Me.Close()
        Me.Tag = "Delete"
    End Sub

    Private Sub CmdInsert_Click(sender As Object, e As EventArgs) Handles cmdInsert.Click
        Me.Close()
        Me.Tag = "Insert"
    End Sub

    Private Sub CmdOkay_Click(sender As Object, e As EventArgs) Handles cmdOkay.Click
        Me.Close()
        Me.Tag = "Okay"
    End Sub

    Private Sub FrmSelectPoints_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Every button and Escape close the dialog, so position and size are saved each time it
        ' ends.
        SaveFormLocationSize(Me)
    End Sub

    Private Sub FrmSelectPoints_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub FrmSelectPoints_Load(sender As Object, e As EventArgs) Handles Me.Load

        LoadFormLocationSize(Me)

    End Sub

    Private Sub FrmSelectPoints_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        If cmdDelete.Visible = False Then
            ' Recentres Okay and Cancel only when Delete is hidden. For a Width of 500, Okay goes
            ' to 108 and Cancel to 293.
            cmdOkay.Left = CInt((Me.Width / 2) - 142)
            cmdCancel.Left = CInt((Me.Width / 2) + 43)
        End If

    End Sub

    Private Sub BtnSelectAll_Click(sender As Object, e As EventArgs) Handles btnSelectAll.Click
        For Idx As Integer = 0 To Me.lstPoints.Items.Count - 1
            lstPoints.SetSelected(Idx, True)
        Next
    End Sub

    Public Sub SizeForm()

        '###############################################################################################################################
        '   Purpose: Set the form height to show all pts with 4 blank lines at the bottom.
        '###############################################################################################################################

        Dim I As Integer

        '   Set the form height.
        I = Me.lstPoints.Items.Count
        ' Over 50 points, the form fills the screen height and moves to the top.
        If I > 50 Then
            Me.Height = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
            Me.Top = 0
        ElseIf I = 1 Then
            Me.Height = 161
        Else
            ' Each point adds 18; for example, 10 points give a height of 310, and none gives 130.
            Me.Height = I * 18 + 130
        End If
    End Sub
End Class
