''' <summary>
''' Shows the stored settings for a selected tree node, and saves and restores the form's position
''' and size on close and load. Each name-value pair from the node's settings section is joined into
''' one text for ViewFile, while ReadRegistryValue reads a single registry value as text.
''' </summary>
Public Class frmTreeView
    Public strPath As String

    Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim nam As String = ""
        Dim val As String = ""
        Dim str As String = ""
        ': filter out folders & headings
        If e.Node.Text = My.Application.Info.Title Then
            Return
        End If

        Dim s(,) As String = GetAllSettings(My.Application.Info.Title, e.Node.Text)
        ' GetAllSettings gives Nothing for a section with no entries, so no viewer opens.
        If s Is Nothing Then
        Else
            For i As Integer = 0 To s.GetUpperBound(0)
                str = str & s(i, 0) & " = " & s(i, 1) & vbCrLf
            Next i
            ViewFile(str, False, 1, My.Application.Info.Title & " ", "N", False, False, False)
        End If
    End Sub


    Private Sub frmTreeView_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormLocationSize(Me)
    End Sub
    Private Sub frmTreeView_Load(sender As Object, e As EventArgs) Handles Me.Load
        LoadFormLocationSize(Me)
    End Sub
    Function ReadRegistryValue(ByVal MainKey As Microsoft.Win32.RegistryKey, _
ByVal sKey As String, ByVal sKeyName As String, _
ByRef oNameValue As Object) As String

        Dim readHandle As Microsoft.Win32.RegistryKey = Nothing
        Dim sValue As String = ""
        Try
            readHandle = MainKey.OpenSubKey(sKey, False)
            If readHandle Is Nothing Then _
Throw New System.Exception( _
"The Registry SubKey provided doesn't exist!")
            oNameValue = readHandle.GetValue(sKeyName)
            ' A missing value name leaves oNameValue Nothing, so ToString throws, the error is
            ' shown and an empty string is returned.
            sValue = oNameValue.ToString
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error: Reading Registry Value", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on both success and failure.
            If readHandle IsNot Nothing Then readHandle.Close()
        End Try
        Return sValue
    End Function
End Class
