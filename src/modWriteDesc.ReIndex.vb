' Rebuilds an index over a random-access description file of fixed-size records, mapping each
' positive SSNum to its record position and tracking the lowest and highest SSNum. Record 1 is a
' header whose RecHistory gives the photo directory. Records 2 onward are read, normalized and
' written back in place when changed. The file's last-write time is saved first and restored at
' the end, so these rewrites leave it unchanged.
Imports System.IO

Partial Module modWriteDesc

Public Sub ReIndex(ByRef DesFName As String, ByRef ErrMsg As String)

  On Error GoTo ErrProc

  Dim i As Integer
  Dim RecSize As Integer
  Dim TotalRecs As Integer
  Dim DesIn As Short 'Desc file
  Dim descdate As Date

  ErrMsg = ""
  RecSize = Len(Desc)
  TotalRecs = FileLen(DesFName) / RecSize
  DesIn = FreeFile
  Array.Clear(RecordNumber, 0, RecordNumber.Length)
  ' LowSSN starts high and HighSSN at zero so the first positive SSNum sets both.
  LowSSN = 9999
  HighSSN = 0
  RecordNumber(0) = 1 'Set first element to 1 for record number so subscripts won't be 0
  descdate = File.GetLastWriteTime(DesFName)

  FileOpen(DesIn, DesFName, OpenMode.Random, , OpenShare.Shared, RecSize)

  FileGet(DesIn, Desc, 1)
  gblPhotoDir = Trim$(RemNull(Desc.RecHistory))

If Desc.Restart = "Y" Then blnRestart = True
  ClearDescVariable()

  ' Any record flagged Restart "Y" sets blnRestart, and the flag is never cleared here.
  For i = 2 To TotalRecs
    FileGet(DesIn, Desc, i)
    If Desc.Restart = "Y" Then blnRestart = True

    If ((Desc.HSource = "S") Or (Desc.HSource = "O")) Then
      'if no decimal in Latitude but decimal in longitude, then probably the wrong source and order
      If NumDec(Desc.Latitude, True) = 1 Then
        Desc.HSource = "O"
        Desc.HOrder = "4"
        Desc.HClass = "0"
        If Desc.HTech <> "P" Then Desc.HTech = "W"
        FilePut(DesIn, Desc, i)
      ElseIf (NumDec(Desc.Longitude, True) = 2) Then
        'if decimal in Latitude and longitude has two decimals then its possibly highway marker coordinates
        Desc.HSource = "O"
        Desc.HOrder = "4"
        Desc.HClass = "0"
        Desc.HTech = "X"
        FilePut(DesIn, Desc, i)
      End If
    End If

    If Desc.RFPUnits = "FT" Then
      ' Feet become centimetres with no decimals, e.g. 5 FT gives 5 × 30.48 = 152.4, stored as 152
      ' CM.
      Desc.RFPHeight = (Val(Desc.RFPHeight) * 30.48).ToString("##0")
      Desc.RFPUnits = "CM"
      FilePut(DesIn, Desc, i)
    ElseIf Desc.RFPUnits = "IN" Then
      Desc.RFPHeight = (Val(Desc.RFPHeight) * 2.54).ToString("##0")
      Desc.RFPUnits = "CM"
      FilePut(DesIn, Desc, i)
    End If

    If Desc.RPUnits = "FT" Or (Trim(RemNull(Desc.RPUnits)) = "F") Then
      ' Feet become metres with one decimal, e.g. 10 FT gives 10 / 3.2808 ≈ 3.0 M.
      Desc.RPDepth = (Val(Desc.RPDepth) / 3.2808).ToString("#0.0")
      Desc.RPUnits = "M"
      FilePut(DesIn, Desc, i)
    End If

    If Desc.SlDepthUnits = "FT" Or (Trim(RemNull(Desc.SlDepthUnits)) = "F") Then
      Desc.SleeveDepth = (Val(Desc.SleeveDepth) / 3.2808).ToString("#0.0")
      Desc.SlDepthUnits = "M"
      FilePut(DesIn, Desc, i)
    End If

    If (Val(Desc.SSNum) > 0) Then
      ' For example, SSNum 7 in record 12 sets RecordNumber(7) = 12; a later record with the same
      ' SSNum overwrites it.
      RecordNumber(Val(Desc.SSNum)) = i
      If (Val(Desc.SSNum) = 0) Then
        LowSSN = 9999
        HighSSN = 0
      Else
        If LowSSN > Val(Desc.SSNum) Then LowSSN = Val(Desc.SSNum)
        If HighSSN < Val(Desc.SSNum) Then HighSSN = Val(Desc.SSNum)
      End If
    End If
  Next i

  FileClose(DesIn)
  File.SetLastWriteTime(DesFName, descdate)
  Exit Sub

ErrProc:
  ' FileClose with no arguments closes every file opened with FileOpen, not just DesIn.
  FileClose()
  ErrMsg = "Error indexing file!"

End Sub

End Module
