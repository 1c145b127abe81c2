Option Strict Off
Option Explicit On

''' <summary>
''' A small modeless message window (lblMsg holds the text), closed with OK.
''' </summary>
Friend Class dlgSplashMsg
    Inherits System.Windows.Forms.Form

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub
End Class
