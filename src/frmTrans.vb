' Builds a plain-text transmittal for a leveling project from this form's counts, item labels and
' return-address boxes, writing it to TranFile and then opening it in frmMain's editor at 80
' columns. Load must run first, because it fills the control collections that cmdOkay indexes by
' position. Tag reports the outcome to whoever shows the form, and the form's position is saved on
' closing and restored on load.
Option Explicit On

Imports System.Windows.Forms

Friend Class frmTrans
  Inherits System.Windows.Forms.Form
  ''' <summary>
  ''' Each collection is 1-based and holds controls in suffix order, so item K pairs a count box
  ''' with the label of the same number.
  ''' </summary>
  ReadOnly LBCahierItems As New Collection
  ReadOnly LBDiskItems As New Collection
  ReadOnly TBAddress As New Collection
  ReadOnly TBCahierItems As New Collection
  ReadOnly TBDiskItems As New Collection

  Private Sub cmdCancel_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
    Me.Tag = ""
    Me.Close()
  End Sub

  Private Sub cmdOkay_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles cmdOkay.Click
    On Error GoTo WinErr
    Dim FF As Short
    Dim J As Short
    Dim K As Short
    Dim ErrMsg As String
    Dim Pos As Short
    Dim Pt1 As String
    Dim Pt2 As String
    Dim Pos1 As Short

    FF = CShort(FreeFile())
    ' Output mode overwrites any previous transmittal in TranFile.
    FileOpen(FF, TranFile, OpenMode.Output)
    For K = 1 To 5
      PrintLine(FF, "")
    Next K
    PrintLine(FF, "To: Alex Morgan")
    PrintLine(FF, "    Survey Records Office")
    PrintLine(FF, "    100 Main Street")
    PrintLine(FF, "    Building 1, Rm 100")
    PrintLine(FF, "    Anytown, ST 00000")
    PrintLine(FF, "")
    PrintLine(FF, "")
    PrintLine(FF, TAB(15), "TRANSMITTAL OF GEODETIC LEVELING PROJECT MATERIAL")

    Pos = CShort(Len(gblProjTitle))
    ' Short titles are centred in 80 columns, so a 40-character title starts at column (80-40)\2 =
    ' 20. Longer titles are split at the first space found from character 30 on, and each half is
    ' centred.
    If Pos < 70 Then
      Pos1 = CShort((80 - Pos) \ 2)
      PrintLine(FF, TAB(Pos1), gblProjTitle)
    Else
      Pos1 = CShort(InStr(30, gblProjTitle, " "))
      Pt1 = Strings.Left(gblProjTitle, Pos1 - 1)
      Pt2 = Mid(gblProjTitle, Pos1 + 1)
      Pos1 = CShort((80 - Len(Pt1)) \ 2)
      PrintLine(FF, TAB(Pos1), Pt1)
      Pos1 = CShort((80 - Len(Pt2)) \ 2)
      PrintLine(FF, TAB(Pos1), Pt2)
    End If

    'Cahier Items:
    J = 0
    ' Val reads leading digits and yields 0 for blank or non-numeric text, so "3 boxes" counts as
    ' 3 while an empty box skips the whole cahier section.
    If Val(txtCahier.Text) > 0 Then
      PrintLine(FF, "")
      PrintLine(FF, "")
      PrintLine(FF, TAB(5), txtCahier.Text & " Cahier Containing:")
      PrintLine(FF, "")
      For K = 1 To 4
        If Val(TBCahierItems.Item(K).Text) > 0 Then
          Print(FF, TAB(10), TBCahierItems.Item(K).Text & " ")
          PrintLine(FF, LBCahierItems.Item(K).Text)
        End If
      Next K
    End If

    'Disk Items
    PrintLine(FF, "")
    PrintLine(FF, "")
    J = 0
    ' Unlike the cahier section, this heading is printed even when the disk count is zero or
    ' blank.
    PrintLine(FF, TAB(5), txtCompDisk.Text & " Computer Disk(s) Containing:")
    PrintLine(FF, "")
    For K = 1 To 6
      If Val(TBDiskItems.Item(K).Text) > 0 Then
        Print(FF, TAB(10), TBDiskItems.Item(K).Text & " ")
        PrintLine(FF, LBDiskItems.Item(K).Text)
      End If
    Next K
    PrintLine(FF, "")
    PrintLine(FF, "")
    PrintLine(FF, TAB(5), "Return receipted copy to:")
    PrintLine(FF, "")
    ' All four address lines are written, including blank ones, so the block keeps a fixed height.
    For K = 1 To 4
      PrintLine(FF, TAB(10), TBAddress.Item(K).Text)
    Next K
    FileClose(FF)

    MsgBox("Transmittal created!")
    ' Tag is "Okay" here and "" on Cancel or Escape; Close on a modal form keeps it alive so its Tag can
    ' still be read.
    Me.Tag = "Okay"
    ' The form is closed before the editor opens, so the editor does not appear behind this
    ' dialog.
    Me.Close()
    My.Forms.frmMain.EditFile(TranFile, 80, "AllChar")
    Exit Sub

WinErr:
    ' FileClose with no arguments closes every file opened with FileOpen, which releases FF if the
    ' failure came after it was opened.
    FileClose()
    ErrMsg = ControlChars.CrLf & Err.Description
    MsgBox(ErrMsg, , "")
    SaveErrorInfo(Err.Description, "", Me.Name, "cmdOkay.Click")
    Exit Sub
  End Sub

  Private Sub frmTrans_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    SaveFormLocationSize(Me)
  End Sub

  Private Sub frmTrans_KeyDown(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    Dim KeyCode As Short = CShort(eventArgs.KeyCode)
    Dim Shift As Short = CShort(eventArgs.KeyData \ &H10000)

    If KeyCode = 27 Then
      Me.Tag = ""
      Me.Close()
    End If
  End Sub

  ''' <summary>
  ''' Load runs once per instance, and Close on the modal form keeps the instance, so the collections are filled only
  ''' once.
  ''' </summary>
  Private Sub frmTrans_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' This restores the placement that FormClosing stores through SaveFormLocationSize.
    LoadFormLocationSize(Me)
    TBAddress.Add(txtAddress_1)
    TBAddress.Add(txtAddress_2)
    TBAddress.Add(txtAddress_3)
    TBAddress.Add(txtAddress_4)

    TBCahierItems.Add(txtCahierItems_1)
    TBCahierItems.Add(txtCahierItems_2)
    TBCahierItems.Add(txtCahierItems_3)
    TBCahierItems.Add(txtCahierItems_4)

    LBCahierItems.Add(lblCahierItems_1)
    LBCahierItems.Add(lblCahierItems_2)
    LBCahierItems.Add(lblCahierItems_3)
    LBCahierItems.Add(lblCahierItems_4)

    TBDiskItems.Add(txtDiskItems_1)
    TBDiskItems.Add(txtDiskItems_2)
    TBDiskItems.Add(txtDiskItems_3)
    TBDiskItems.Add(txtDiskItems_4)
    TBDiskItems.Add(txtDiskItems_5)
    TBDiskItems.Add(txtDiskItems_6)

    LBDiskItems.Add(lblDiskItems_1)
    LBDiskItems.Add(lblDiskItems_2)
    LBDiskItems.Add(lblDiskItems_3)
    LBDiskItems.Add(lblDiskItems_4)
    LBDiskItems.Add(lblDiskItems_5)
    LBDiskItems.Add(lblDiskItems_6)

    ' The second address line is prefilled from frmMain's Organ value, and the user can still edit
    ' it.
    txtAddress_2.Text = My.Forms.frmMain.Organ
  End Sub

  ''' <summary>
  ''' Only txtAddress_1 uses this filter, which lets through comma, hyphen, period, digits,
  ''' upper-case letters, space and backspace. Lower-case letters are raised by 32, so 'a' (97)
  ''' becomes 'A' (65).
  ''' </summary>
  Private Sub txAddress_KeyPress(ByVal Sender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtAddress_1.KeyPress
    Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))

    Select Case KeyAscii
      Case System.Windows.Forms.Keys.Back, 0 'System.Windows.Forms.Keys.Back is allowed
      Case System.Windows.Forms.Keys.Space 'Space is allowed
      Case System.Windows.Forms.Keys.Enter
        ' Enter moves focus to the next control instead of being typed.
        System.Windows.Forms.SendKeys.Send("{tab}")
        KeyAscii = 0
      Case 44 To 46, Keys.D0 To Keys.D9, Keys.A To Keys.Z
        'Allowed
      Case 97 To 122 '(Lower case letters) change to upper case
        KeyAscii = CShort(KeyAscii - 32)
      Case Else
        Beep()
        KeyAscii = 0
    End Select

    ' A code of 0 marks the key as rejected, and setting Handled stops it from reaching the text
    ' box.
    eventArgs.KeyChar = Chr(CInt(KeyAscii))
    If KeyAscii = 0 Then eventArgs.Handled = True
  End Sub
End Class
