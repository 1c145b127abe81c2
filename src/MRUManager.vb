Option Strict Off
Option Explicit On

''' <summary>
''' Keeps the recent-files list of a menu item. The list is kept in the program's settings
''' (GetSetting/SaveSetting under the title, section "Recent"), newest first, and shown as the
''' item's drop-down followed by "Clear list". An entry reads "path" or "path | description".
''' </summary>
Friend Class MRUManager
    Private Const intMaxFiles As Short = 10
    Private Const strSection As String = "Recent"
    Private mnuParent As ToolStripMenuItem
    Private strTitle As String
    Private ehClick As EventHandler

    ''' <summary>
    ''' Binds the list to mnuMenu, reads it from the settings of strAppTitle and fills the menu.
    ''' ehHandler, which may be Nothing, is attached to each file item.
    ''' </summary>
    Public Sub New(ByVal mnuMenu As ToolStripMenuItem, ByVal strAppTitle As String, ByVal ehHandler As EventHandler)
        mnuParent = mnuMenu
        strTitle = strAppTitle
        ehClick = ehHandler
        FillMenu(GetFiles())
    End Sub

    ''' <summary>
    ''' Puts strFile at the top of the list, dropping any older entry for the same path.
    ''' </summary>
    Public Sub AddRecentFile(ByVal strFile As String)
        Dim lstFiles As List(Of String) = GetFiles()
        RemoveFrom(lstFiles, strFile)
        lstFiles.Insert(0, strFile)
        SaveFiles(lstFiles)
    End Sub

    ''' <summary>
    ''' Takes the entries for strFile's path off the list.
    ''' </summary>
    Public Sub RemoveRecentFile(ByVal strFile As String)
        Dim lstFiles As List(Of String) = GetFiles()
        RemoveFrom(lstFiles, strFile)
        SaveFiles(lstFiles)
    End Sub

    Private Function GetFiles() As List(Of String)
        Dim lstFiles As New List(Of String)
        Dim strFile As String
        For intI As Integer = 1 To intMaxFiles
            strFile = GetSetting(strTitle, strSection, "File" & intI, "")
            If strFile <> "" Then lstFiles.Add(strFile)
        Next
        Return lstFiles
    End Function

    ''' <summary>
    ''' Entries match on the path before " | ", ignoring case.
    ''' </summary>
    Private Sub RemoveFrom(ByVal lstFiles As List(Of String), ByVal strFile As String)
        Dim strPath As String = Split(strFile, " | ")(0)
        lstFiles.RemoveAll(Function(s) String.Compare(Split(s, " | ")(0), strPath, True) = 0)
    End Sub

    Private Sub SaveFiles(ByVal lstFiles As List(Of String))
        For intI As Integer = 1 To intMaxFiles
            If intI <= lstFiles.Count Then
                SaveSetting(strTitle, strSection, "File" & intI, lstFiles(intI - 1))
            ElseIf GetSetting(strTitle, strSection, "File" & intI, "") <> "" Then
                ' Only keys that exist are deleted, since DeleteSetting fails on a missing one.
                DeleteSetting(strTitle, strSection, "File" & intI)
            End If
        Next
        FillMenu(GetFiles())
    End Sub

    Private Sub FillMenu(ByVal lstFiles As List(Of String))
        mnuParent.DropDownItems.Clear()
        For Each strFile As String In lstFiles
            mnuParent.DropDownItems.Add(strFile, Nothing, ehClick)
        Next
        mnuParent.DropDownItems.Add("Clear list", Nothing, AddressOf ClearList_Click)
        mnuParent.Enabled = lstFiles.Count > 0
    End Sub

    Private Sub ClearList_Click(ByVal sender As Object, ByVal e As EventArgs)
        SaveFiles(New List(Of String))
    End Sub
End Class
