' Shows the program's title and version, builds a plain-text report of machine, network, operating
' system, memory, monitor and time-zone details, and lets the user browse or delete registry
' settings under the current user. The system-info handler either passes the report to ViewFile
' or, when DlgTrouble is visible, stores it in strSysInfo instead. Both registry-browse buttons
' clear frmTreeView's tree, fill it through the recursive EnumRegKeys walk from a start path,
' expand it and show the form. The form's position and size are restored on load and saved on
' close through shared helpers.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic
Imports System.Net
Imports System.Net.Sockets
Friend Class frmAbout
    Inherits System.Windows.Forms.Form

    'Purpose - Display Machine resources and credits

    Public strSysInfo As String = "" 'next line uses this
    Public Sub cmdSysInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSysInfo.Click

        ' Any failing lookup (DNS, BIOS property, registry) skips just that statement, so the
        ' report still gets built, with that line missing.
        On Error Resume Next

        'Purpose - Display system information, ie:
        'Memory on the machine

        Dim i As Integer
        Dim str As String

        str = "Computer Information: " & vbNewLine

        Dim strType As String
        Dim strNameSep As String
        strType = ""
        strNameSep = ""

        Dim strSerialPorts As String = "Serial Ports: "
        Dim sp As String

        ' Each port name is followed by a space, so COM1 and COM3 give "Serial Ports: COM1 COM3 ".
        For Each sp In My.Computer.Ports.SerialPortNames
            strSerialPorts = strSerialPorts & sp & " "
        Next

        Dim objIP As IPAddress
        Dim strHost As String = System.Net.Dns.GetHostName()
        Dim strIP As String = ""

        ' Only the first IPv4 address is kept and IPv6 entries are passed over; with no IPv4
        ' address strIP stays empty and the report line ends after the label.
        For Each objIP In System.Net.Dns.GetHostEntry(strHost).AddressList
            If (objIP.AddressFamily = AddressFamily.InterNetwork) Then
                strIP = objIP.ToString
                Exit For
            End If
        Next

        str = str & "Local IP Address: " & strIP & vbNewLine
        str = str & "User Name: " & GetUserName() & vbNewLine
        str = str & "User Profile: " & Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & vbNewLine
        str = str & "Application Data Folder: " & Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & vbNewLine
        str = str & "Computer Name: " & My.Computer.Name & vbNewLine
        str = str & "Computer Make: " & GetBiosProperty("Manufacturer") & vbNewLine
        str = str & "Computer Serial Number: " & GetBiosProperty("SerialNumber") & vbNewLine
        str = str & "BIOS version: " & GetBiosProperty("Version") & vbNewLine
        str = str & "Operating System Version: " & My.Computer.Info.OSVersion & vbNewLine
        str = str & "Operating System Name: " & My.Computer.Info.OSFullName & vbNewLine
        str = str & "Operating System Platform: " & My.Computer.Info.OSPlatform & vbNewLine
        ' The pattern adds digit grouping, so 8589934592 bytes shows as 8,589,934,592.
        str = str & "Total Physical Memory: " & Format(My.Computer.Info.TotalPhysicalMemory, "###,###,###,###") & " bytes" & vbNewLine
        str = str & "Available Physical Memory: " & Format(My.Computer.Info.AvailablePhysicalMemory, "###,###,###,###") & " bytes" & vbNewLine
        str = str & "Total Virtual Memory: " & Format(My.Computer.Info.TotalVirtualMemory, "###,###,###,###") & " bytes" & vbNewLine
        str = str & "Available Virtual Memory: " & Format(My.Computer.Info.AvailableVirtualMemory, "###,###,###,###") & " bytes" & vbNewLine
        str = str & ".net Framework Version: " & System.Runtime.InteropServices.RuntimeEnvironment.GetSystemVersion() & vbNewLine
        ' Reads the Timeout value the program saved through the VB settings API, showing 30 when
        ' none has been saved.
        str = str & "Internet Timeout: " & GetSetting(My.Application.Info.Title, "Settings", "Timeout", "30") & " Sec." & vbNewLine
        str = str & strSerialPorts & vbNewLine
        str = str & "Number of Monitors: " & gblMonitors.ToString & vbNewLine

        ' Screens are numbered from 1 in the text but indexed from 0 in AllScreens; if gblMonitors
        ' is larger than the real screen count, the indexing error is swallowed and that monitor
        ' line is dropped.
        For i = 1 To gblMonitors
            str = str & "Monitor " & i.ToString & ": " & Windows.Forms.Screen.AllScreens(i - 1).WorkingArea.Width.ToString & "x" _
                  & Windows.Forms.Screen.AllScreens(i - 1).WorkingArea.Height.ToString & vbNewLine
        Next
        str = str & "Standard Time zone: " & System.TimeZone.CurrentTimeZone.StandardName & vbNewLine
        str = str & "Daylight Time zone: " & System.TimeZone.CurrentTimeZone.DaylightName & vbNewLine
        str = str & "IE Explorer/Edge Version: " & GetBrowserVersion.ToString & vbNewLine
        ' While the troubleshooting dialog is open the report is kept rather than displayed.
        If DlgTrouble.Visible Then
            strSysInfo = str
        Else
            ViewFile(str, False, 0, "", "P", False, False, False)
        End If

    End Sub
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub


    Private Sub frmAbout_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveFormLocationSize(Me)
    End Sub

    Private Sub frmAbout_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadFormLocationSize(Me)
        Me.Text = ("About " & My.Application.Info.Title)
        ' Minor is padded to two digits, so major 3, minor 5 gives "Version 3.05." followed by
        ' gblRevision.
        Me.lblVersion.Text = ("Version " & My.Application.Info.Version.Major.ToString("#0") & "." & My.Application.Info.Version.Minor.ToString("00") & "." & gblRevision)
        Me.lblTitle.Text = My.Application.Info.Title
        Me.lblDescription.Text = ""
    End Sub
    Private Sub btnRegistry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegistry.Click

        On Error Resume Next

        Dim objReg As RegistryKey
        objReg = Registry.CurrentUser
        ' This is the HKCU area where SaveSetting and GetSetting keep this program's values.
        frmTreeView.strPath = "Software\VB and VBA Program Settings\" & My.Application.Info.Title
        ' Clearing first stops repeated clicks from stacking duplicate trees.
        frmTreeView.TreeView1.Nodes.Clear()
        frmTreeView.TreeView1.Nodes.Add(New TreeNode(My.Application.Info.Title))
        EnumRegKeys("Software\VB and VBA Program Settings\" & My.Application.Info.Title, frmTreeView.TreeView1.Nodes(0))
        frmTreeView.TreeView1.ExpandAll()
        frmTreeView.Show()
    End Sub
    ''' <summary>
    ''' Opens each key read-only and does the recursion in Finally, so it runs whether or not the
    ''' open succeeded; a key that does not exist gives Nothing and adds no children.
    ''' </summary>
    Private Sub EnumRegKeys(ByVal Path As String, ByVal node As TreeNode)
        Dim Key As RegistryKey = Nothing

        Try
            Key = Registry.CurrentUser.OpenSubKey(Path, False)
        Catch ex As System.Security.SecurityException
            ' User does not have necessary permission to view the contents
            ' of this key. So, just add the key name

            Dim Index As Integer = Path.LastIndexOf("\"c)
            ' On a permission error only the last path segment is added, e.g. "A\B\C" adds "C".
            node.Nodes.Add(Path.Substring(Index + 1))
        Finally
            If Key IsNot Nothing AndAlso Key.SubKeyCount > 0 Then
                ' return subkey name only (ex: Microsoft)
                For Each item As String In Key.GetSubKeyNames()
                    ' Moves node down to the new child for the recursive call, then back to its
                    ' parent so the next sibling attaches at the same level.
                    node = node.Nodes.Add(item)
                    EnumRegKeys(Path & "\" & item, node)
                    node = node.Parent
                Next
            End If
            ' Each key is closed after all its children are walked, so at most one key per depth
            ' level is open.
            If Key IsNot Nothing Then Key.Close()
        End Try
    End Sub
    Private Sub btnClearReg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearReg.Click

        On Error GoTo ErrHandler

        '    10-21-2005 clears registry settings

        Dim rc As MsgBoxResult
        Dim str As String
        str = "Warning " & vbNewLine & "This will clear window locations, sizes, MRU File list and program defaults!" & vbNewLine & "   Continue?"



        ' DefaultButton2 makes No the default, so pressing Enter does not delete anything.
        rc = MsgBox(str, MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, "Clear Program Registry Settings")
        If rc = MsgBoxResult.No Then Exit Sub

        ' Removes the whole settings tree; if it does not exist, DeleteSubKeyTree throws and
        ' control goes to ErrHandler, which shows and logs the message.
        My.Computer.Registry.CurrentUser.DeleteSubKeyTree("Software\VB and VBA Program Settings\" & My.Application.Info.Title)

        dlgSplashMsg.lblMsg.Text = "Done!"
        dlgSplashMsg.Show()
        Exit Sub
ErrHandler:
        MsgBox(Err.Description)
        ' Logs the error with this form's name and the handler name so it can be traced.
        SaveErrorInfo(Err.Description, "", Me.Name, "btnClearReg.Click")
    End Sub
    Private Sub btnTrouble_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrouble.Click
        ' The About form closes before the troubleshooting dialog opens.
        Me.Close()
        DlgTrouble.Show()
    End Sub
    Private Sub btnRegInfo2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegInfo2.Click
        On Error Resume Next

        Dim objReg As RegistryKey
        objReg = Registry.CurrentUser
        ' The root node still carries the program title, though the walk starts at the Internet
        ' Explorer feature-control key.
        Dim sPath As String = "Software\Microsoft\Internet Explorer\Main\FeatureControl"
        frmTreeView.strPath = "Software\Microsoft\Internet Explorer\Main\FeatureControl"
        frmTreeView.TreeView1.Nodes.Clear()
        frmTreeView.TreeView1.Nodes.Add(New TreeNode(My.Application.Info.Title))
        EnumRegKeys(sPath, frmTreeView.TreeView1.Nodes(0))
        frmTreeView.TreeView1.ExpandAll()
        frmTreeView.strPath = sPath
        frmTreeView.Show()

    End Sub
End Class
