Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileSystem

Partial Module modWriteDesc
	'---------------------------------------------------------
	'Source file Name: modWriteDesc.bas
	'
	'Description:
	'   MODULE CONTAINS PROCEDURES FOR WRITING THE DESC FILE

    Sub ImportBlueBook(ByRef ErrMsg As String)
        Dim BbkTextLine As String

        Dim DataPrevRec As Short 'Holds the sequence number of the previous line read.

        Dim InFile() As String
        Dim tseq_num, BbkFileNum As Short
        Dim i As Integer

        Dim HistorySW As Boolean
        Dim CoordSW As Boolean
        Dim TxtSW As Boolean

        Dim strFileType As String = ""

        Dim HistorRecStr As String = ""

        Dim StartStr As String = ""
        Dim CompStr As String = ""

        '************************************
        Dim Tempstring As String = "" ' Can't use a substring of a dimmed variable as an argument of an InStr() Function.
        Dim JobCode As String = ""
        Dim Agcy As String = ""
        Dim AccNum As String = ""
        Dim TempRecNum As Short
        Dim LatStr As String = ""
        Dim LonStr As String = ""
        Dim MonCat As String = ""
        '************************************

        'Open book text file and read it into an array of strings.
        'The file is read just like an ordinary CR, LF, CR, LF text file.
        '**************************************************************
        ReDim InFile(0)
        Call FTA(BbkFile, InFile, strFileType, ErrMsg, False)
        BbkFileNum = FreeFile
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        For i = LBound(InFile) To UBound(InFile)
            BbkTextLine = InFile(i)

            'Check for the correct header.
            '*****************************
            If i = 0 Then 'Assume 1st line in array. If it is fine, we won't bother to check subsequent blocks.
                ' Only the first line is checked. The file type must sit in columns 11-18.
                If VB.Mid(BbkTextLine, 11, 8) = "GEODDESC" Then
                    'Assigning the control strings values
                    '***********************************************************
                    JobCode = VB.Mid(BbkTextLine, 8, 2)
                    Tempstring = ""
                    Call GetAgcyGrpCode(VB.Mid(BbkTextLine, 19, 6), Agcy, Tempstring)
                    With frmDataSet
                        'Assign initial value for each type
                        .txtJobCode.Text = JobCode
                        .cboAgency.Text = VB.Mid(BbkTextLine, 19, 6)
                        .cboAgcyGrp.Text = Agcy
                        .txtAgcyName.Text = Tempstring
                    End With

                    ' Start and completion both begin at the header's columns 73-80 and are
                    ' widened by the recovery values in the type 20 lines.
                    StartStr = VB.Mid(BbkTextLine, 73, 8)
                    CompStr = VB.Mid(BbkTextLine, 73, 8)
                    ' Header values go to the job form before any station lines are processed.
                    frmDataSet.cmdOkay_Click(Nothing, New System.EventArgs())
                Else
                    ' The cursor is reset here because this early exit skips the reset at the end.
                    ErrMsg = "Invalid description file type!" & vbCrLf & "Must be GEODDESC"
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    Exit Sub
                End If
            Else
                tseq_num = VB.Val(VB.Mid(BbkTextLine, 8, 2))

                ' A drop in the sequence code means a new station block has begun, so the station
                ' built from the previous lines is finished and written here. DataPrevRec starts
                ' at 0, so the first data line never triggers this.
                If tseq_num < DataPrevRec Then
                    If Not VB.Val(Desc.SSNum) = 0 Then
                        TempRecNum = VB.Val(Desc.SSNum)

                        'Finish description text.
                        If VB.Len(HistorRecStr) > 4900 Then HistorRecStr = VB.Right(HistorRecStr, 4900)
                        ' Source line breaks become spaces before the marker replacements, so the
                        ' only breaks left are the ones inserted next. The text can grow past 4900
                        ' again here: each "$" becomes two characters and each "To reach" gains
                        ' four.
                        HistorRecStr = Replace(HistorRecStr, vbCrLf, " ")
                        HistorRecStr = Replace(HistorRecStr, "To reach", vbCrLf & vbCrLf & "To reach") 'OK, so this is kludgy. But it looks like it works.
                        HistorRecStr = Replace(HistorRecStr, "$", vbCrLf)
                        'Every time we have to figure out the Lat Long from RECDESC info
                        'So, we are calling getlat long from text before writing the record.
                        '******************************************************************

                        GetLatLonFromText(HistorRecStr, LatStr, LonStr, CoordSW, ErrMsg)
                        ' Coordinates are overwritten only when both parts were found. The first
                        ' character is the hemisphere letter and the rest is the value.
                        If LatStr <> "" And LonStr <> "" Then
                            Desc.Hemi1 = Microsoft.VisualBasic.Left(LatStr, 1)
                            Desc.Latitude = VB.Mid(LatStr, 2)
                            Desc.Hemi2 = Microsoft.VisualBasic.Left(LonStr, 1)
                            Desc.Longitude = VB.Mid(LonStr, 2)

                            'Find precision based on number of decimals.
                            Select Case NumDec(Desc.Latitude, True)
                                Case 0 : Desc.HSource = "S" : Desc.HOrder = "4" : Desc.HTech = " "
                                Case 1 : Desc.HSource = "O" : Desc.HOrder = "4" : Desc.HTech = "W"
                                Case Else : Desc.HSource = "O" : Desc.HOrder = "4" : Desc.HTech = "X" '12/29/2014 changed to X from S
                            End Select
                            Desc.HDat = "83"
                        End If

                        'Special case
                        If Desc.Condition = "O" And InStr(1, HistorRecStr, "NOT RECOVERED") > 0 Then
                            ' A mark with condition "O" whose text says "NOT RECOVERED" is stored
                            ' as not recovered.
                            Desc.DRCode = "N"
                            Desc.RecCode = "N"
                            Desc.Condition = "N"
                        End If

                        If HistorySW Then
                            Desc.HistoricalText = HistorRecStr
                        Else
                            Desc.DescriptiveText = HistorRecStr
                        End If
                        ' SpellCheck is set only when the descriptive text is exactly this phrase.
                        If Desc.DescriptiveText = "RECOVERED AS DESCRIBED." Then Desc.SpellCheck = "Y"

                        'Write out the record.
                        Call WriteRecord(DesFile, TempRecNum, TxtSW, ErrMsg)

                        ' The record is cleared so the next station does not inherit fields from
                        ' this one.
                        Call ClearDescVariable()

                        HistorySW = False
                        HistorRecStr = ""
                    End If
                End If

                Select Case tseq_num
                    Case 0
                        'Assigning the control strings values
                        '***********************************************************
                        If VB.Mid(BbkTextLine, 8, 2) = "00" Then
                            Call GetAlphaNum(VB.Mid(BbkTextLine, 11, 8), AccNum, Agcy)

                            'Assign values to the fields.
                            With frmDataSet
                                .cboAccType.Text = Trim(Agcy)
                                .txtAccession.Text = Trim(AccNum)
                                .txtLine.Text = Trim(VB.Mid(BbkTextLine, 19, 4))
                            End With
                        End If
                    Case 1 'Project title.
                        'Assigning the control strings values
                        '***********************************************************
                        frmDataSet.txtProjTitle.Text = Trim(VB.Mid(BbkTextLine, 11))
                    Case 2, 3, 4
                        'Assigning the control strings values
                        '***********************************************************
                        frmDataSet.txtProjTitle.Text = frmDataSet.txtProjTitle.Text & " " & Trim(VB.Mid(BbkTextLine, 11))
                    Case 5 'Comments from the Preparer.
                        'Assigning the control strings values
                        '***********************************************************
                        frmDataSet.txtComment.Text = Trim(VB.Mid(BbkTextLine, 11))
                    ' A type 10 line starts a new station, so Desc is cleared before it is filled.
                    Case 10
                        Call ClearDescVariable()

                        With Desc
                            .SSNum = VB.Mid(BbkTextLine, 11, 4)
                            TempRecNum = VB.Val(Desc.SSNum)
                            .DRCode = VB.Mid(BbkTextLine, 15, 1)
                            ' A "P" code is stored as "D".
                            If .DRCode = "P" Then .DRCode = "D"
                            .RecCode = VB.Mid(BbkTextLine, 16, 1)
                            .Latitude = VB.Mid(BbkTextLine, 18, 6)
                            .Hemi1 = VB.Mid(BbkTextLine, 17, 1)
                            .Longitude = VB.Mid(BbkTextLine, 25, 7)

                            .Hemi2 = VB.Mid(BbkTextLine, 24, 1)
                            .HSource = "S"
                            .OHt = VB.Mid(BbkTextLine, 32, 5)
                            .Country = gblCountry
                            .State = VB.Mid(BbkTextLine, 47, 2)
                            .County = VB.Mid(BbkTextLine, 49, 20)
                            .Application = VB.Mid(BbkTextLine, 69, 4)


                            'Check satellite flag.
                            '*********************
                            If InStr(1, .Application, "P") > 0 Then
                                ' A "P" or "N" anywhere in columns 69-72 is a satellite flag, not
                                ' an application, so the field is cleared. Otherwise the
                                ' application is kept and the flag is blank.
                                .Satellite = "Y"
                                .Application = ""
                            ElseIf InStr(1, .Application, "N") > 0 Then
                                .Satellite = "N"
                                .Application = ""
                            Else
                                .Satellite = " "

                            End If

                            'Assigning value to reciprocal station
                            '*********************************************************
                            If Trim(VB.Mid(BbkTextLine, 73, 6)) = "" Then
                                ' A station with no PID in columns 73-78 and DRCode "R" gets
                                ' RecCode "F".
                                If Desc.DRCode = "R" Then Desc.RecCode = "F"
                            Else
                                .Pid = VB.Mid(BbkTextLine, 73, 6)
                            End If
                        End With
                    Case 13
                        With Desc
                            .Designation = VB.Mid(BbkTextLine, 11, 40)
                            .UdgMkr = VB.Mid(BbkTextLine, 52, 2)
                            .UdgMag = VB.Mid(BbkTextLine, 55, 1)
                            .Trans = VB.Mid(BbkTextLine, 60, 1)
                            .Pack = VB.Mid(BbkTextLine, 63, 4)
                        End With
                    Case 15
                        Desc.AliasName = VB.Mid(BbkTextLine, 11, 40)
                    Case 20
                        'Monument and marker visit dates.
                        With Desc
                            .MonAgcySymbol = VB.Mid(BbkTextLine, 13, 6)
                            .MonDate = VB.Mid(BbkTextLine, 33, 4)
                            .MonCOP = VB.Mid(BbkTextLine, 37, 3)
                            .RcvrAgcySymbol = VB.Mid(BbkTextLine, 44, 6)
                            .RcvrDate = VB.Mid(BbkTextLine, 64, 8)
                            .RcvrCOP = VB.Mid(BbkTextLine, 72, 3)
                            Desc.Condition = VB.Mid(BbkTextLine, 77, 1)

                            'Special situation!
                            If Desc.Condition = "N" Then
                                Desc.DRCode = "N"
                                Desc.RecCode = " "
                                Desc.Condition = "N"

                            End If


                            'Assigning the predict start and end date
                            '***********************************************************
                            Tempstring = Trim(VB.Mid(BbkTextLine, 64, 8))
                            ' The job start and completion values widen to the smallest and
                            ' largest non-blank recovery value, compared numerically with Val. For
                            ' example, if StartStr holds 150 and a record has 120, StartStr
                            ' becomes 120.
                            If Tempstring <> "" Then
                                If Val(Tempstring) < Val(StartStr) Then StartStr = Tempstring
                                If Val(Tempstring) > Val(CompStr) Then CompStr = Tempstring
                            End If

                            If Trim(Desc.RcvrCOP) <> "" Then
                                ' The last non-blank recovery COP read is the one shown on the
                                ' form.
                                frmDataSet.txtCOPInit.Text = Desc.RcvrCOP
                            End If

                        End With
                    Case 26 'Monument category.
                        Call GetMonCatCode(VB.Mid(BbkTextLine, 46, 2), MonCat)
                        ' An unmatched "Z " marker code is given category "O".
                        If MonCat = "" And VB.Mid(BbkTextLine, 46, 2) = "Z " Then
                            MonCat = "O"
                        End If

                        'Surveyor (stamped) data on the monument.
                        With Desc
                            .SurfSet = VB.Mid(BbkTextLine, 11, 35)
                            .SurfSetPhrase = VB.Mid(BbkTextLine, 14, 32)
                            .SurfCat = MonCat
                            .SurfMkr = VB.Mid(BbkTextLine, 46, 2)
                            .SurfMag = VB.Mid(BbkTextLine, 49, 1)
                            .StabOver = VB.Mid(BbkTextLine, 51, 1)
                            .LogoAgcyCode = VB.Mid(BbkTextLine, 54, 6)

                            If .LogoAgcyCode = "USCE  " Then .LogoAgcyCode = "USE   "

                        End With
                    Case 28 'First portion of stamping.
                        With Desc
                            .Stamping = VB.Mid(BbkTextLine, 11, 50)
                        End With
                    Case 29 'Reference point, sleeve depth, RFP
                        Select Case VB.Mid(BbkTextLine, 11, 1)
                            ' A unit letter other than "E" or "M" leaves the units as they were.
                            Case "E" : Desc.RFPUnits = "IN" : Desc.RPUnits = "FT" : Desc.SlDepthUnits = "FT"
                            Case "M" : Desc.RFPUnits = "CM" : Desc.RPUnits = "M" : Desc.SlDepthUnits = "M"
                        End Select
                        Desc.RPDepth = VB.Mid(BbkTextLine, 14, 4)
                        Desc.SleeveDepth = VB.Mid(BbkTextLine, 18, 4)
                        Desc.RFP = VB.Mid(BbkTextLine, 22, 1)
                        Desc.RFPHeight = VB.Mid(BbkTextLine, 23, 2)

                        'Blank all units if amounts are blank.
                        If Trim(Desc.RPDepth) = "" Then Desc.RPUnits = "  "
                        ' Units are set to two spaces whenever their amount is blank.
                        If Trim(Desc.SleeveDepth) = "" Then Desc.SlDepthUnits = "  "
                        If Trim(Desc.RFPHeight) = "" Then Desc.RFPUnits = "  "

                    Case 30
                        ' A short "RAD " line with exactly two slashes is a marker, not text. It
                        ' is blanked so that only its column-11 remainder (now empty) plus a space
                        ' is appended, and it sends the gathered text to HistoricalText instead of
                        ' DescriptiveText.
                        If VB.Mid(BbkTextLine, 11, 4) = "RAD " And
                            (CharacterCount(VB.Mid(BbkTextLine, 11), "/") = 2) And
                            Len(Trim(BbkTextLine)) < 30 Then
                            BbkTextLine = ""
                            HistorySW = True
                        End If
                        'Combine the text lines.
                        HistorRecStr = HistorRecStr & RTrim(VB.Mid(BbkTextLine, 11)) & " "

                    ' These line types are read but not stored.
                    Case 6, 7, 8, 9, 11, 12, 14, 27 'Other more minor stamping lines

                End Select

                DataPrevRec = tseq_num
            End If
        Next i

        'After reaching the end of File
        Call ClearDescVariable()
        '****************************************************
        'Assign the predict start and end date in to textbox.
        '****************************************************
        frmDataSet.txtDtComp.Text = CompStr
        frmDataSet.txtDtStart.Text = StartStr
        ' The form is confirmed a second time so that the start and completion values are applied.
        frmDataSet.cmdOkay_Click(Nothing, New System.EventArgs())

        ' The description file is reindexed only after every record has been written.
        Call ReIndex(DesFile, ErrMsg)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Nulls, CRs and LFs become spaces, then the text is trimmed and padded or cut on the right.
    ''' Fmt3("AB", 4) gives "AB  " and Fmt3("ABCDEF", 4) gives "ABCD". When Col is 0, the trimmed
    ''' text is returned unchanged.
    ''' </summary>
    Function Fmt3(ByVal mytext As String, ByVal Col As Short) As String
		'Format field and chop blank spaces from CRs.
		'This function adds trailing spaces
		Dim NewText As String
		
		NewText = Replace(mytext, Chr(0), " ")
		NewText = Replace(NewText, Chr(13), " ")
		NewText = Replace(NewText, Chr(10), " ")
		NewText = Trim(NewText)
		
		If Len(NewText) < Col Then
			NewText = NewText & Space(Col - Len(NewText))
		ElseIf Len(NewText) > Col And Col <> 0 Then 
			NewText = Microsoft.VisualBasic.Left(NewText, Col)
		End If
		Fmt3 = NewText
	End Function

    ''' <summary>
    ''' Only CR+LF pairs are replaced, so a lone CR or LF stays. Padding goes on the left and
    ''' truncation keeps the rightmost characters: Fmt5("12", 5) gives "   12" and Fmt5("123456", 4)
    ''' gives "3456".
    ''' </summary>
    Function Fmt5(ByVal mytext As String, ByVal Col As Short) As String
		'format field and chop blank spaces from CRs
		'This function adds leading spaces to the text
		Dim NewText As String
		
		NewText = Replace(mytext, Chr(0), " ")
		NewText = Replace(NewText, vbCrLf, " ")
		NewText = Trim(NewText)
		
		If Len(NewText) < Col Then
			NewText = Space(Col - Len(NewText)) & NewText
		ElseIf Len(NewText) > Col And Col <> 0 Then 
			NewText = VB.Right(NewText, Col)
		End If
		
		Fmt5 = NewText
	End Function
	
    ''' <summary>
    ''' Unlike Fmt3 and Fmt5, the text is not trimmed, so leading alignment survives. It is then
    ''' padded or cut on the right to Col.
    ''' </summary>
    Function FmtAng(ByVal mytext As String, ByVal Col As Short) As String
		'Format angle field and chop blank spaces from CRs.
		Dim NewText As String
		
		NewText = Replace(mytext, Chr(0), " ")
		NewText = Replace(NewText, vbCrLf, " ")
		
		' If the second character is blank, two spaces are added in front; if only the third is
		' blank, one space is added. This right-aligns the first number to three characters: "5
		' 30" becomes "  5 30" and "45 12" becomes " 45 12".
		If Microsoft.VisualBasic.Mid(NewText, 2, 1) = " " Then
			NewText = "  " & NewText
		ElseIf Microsoft.VisualBasic.Mid(NewText, 3, 1) = " " Then 
			NewText = " " & NewText
		End If
		
		If Len(NewText) < Col Then
			NewText = NewText & Space(Col - Len(NewText))
		ElseIf Len(NewText) > Col And Col <> 0 Then 
			NewText = Microsoft.VisualBasic.Left(NewText, Col)
		End If
		
		FmtAng = NewText
	End Function
	
    ''' <summary>
    ''' F1 must already be open in Random mode with the DescV4 record length. Records from
    ''' TempDesFile are appended after F1's last record.
    ''' </summary>
    Sub MergeFile(ByVal F1 As Short, ByVal TempDesFile As String, ByVal blnDisregardSSN As Boolean, ByRef ErrMsg As String)
        '  this routine merges 2
        '  description files.  It is intended to
        '  merge the probable duplicate records
        '  to the master desfile.
        '  Records are assumed to be duplicate if
        '  SSN is equal.

        On Error GoTo ErrHand

        Dim F2 As Short
        Dim LenDesc2, F1MaxRecNum, F2MaxRecNum As Integer
        Dim i As Integer
        Dim j As Integer
        Dim ss As Short

        ErrMsg = ""

        'Get record length of this structure.
        LenDesc2 = VB.Len(Desc)

        'Check files to see if they are valid description files.
        If FileLen(TempDesFile) Mod LenDesc2 <> 0 Then
            ErrMsg = "Error opening " & TempDesFile
            Exit Sub
        End If

        'Open away files.
        F2 = FreeFile()

        FileOpen(F2, TempDesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, LenDesc2)

        'Get # records in existing file.
        If LOF(CInt(F1)) >= LenDesc2 Then
            F1MaxRecNum = LOF(CInt(F1)) / LenDesc2
        End If
        'Get # records in new file.
        If LOF(F2) >= i Then
            F2MaxRecNum = LOF(F2) / LenDesc2
        End If


        'Read source merge file and look for SSNum collision.
        For j = 1 To F2MaxRecNum
            ClearDesc2Variable()
            FileGet(F2, Desc2, j)

            'Rewrites the "*" (unknown) to blank as a visual indication of "unknown"

            If Trim(RemNull(Desc2.OHt)) = "*" Then Desc2.OHt = ""
            ' As with OHt, a "*" (unknown) in these fields is stored as blank.
            If Trim(RemNull(Desc2.VObsDt)) = "*" Then Desc2.VObsDt = ""
            If Trim(RemNull(Desc2.VOrder)) = "*" Then Desc2.VOrder = ""
            If Trim(RemNull(Desc2.VSource)) = "*" Then Desc2.VSource = ""
            If Trim(RemNull(Desc2.VTech)) = "*" Then Desc2.VTech = ""
            If Trim(RemNull(Desc2.VClass)) = "*" Then Desc2.VClass = ""
            If Trim(RemNull(Desc2.ModGrav)) = "*" Then Desc2.ModGrav = ""
            If Desc2.SurfMag = "O" Then Desc2.SurfMag = ""


            ' Each merged record is tagged with its source file name, without the extension.
            Desc2.RecFileName = System.IO.Path.GetFileNameWithoutExtension(TempDesFile)

            ' Records whose SSNum is zero or not numeric are skipped and never written to the
            ' master file.
            If Val(Desc2.SSNum) > 0 Then 'legal SS number
                ' When serial numbers are disregarded, every record is appended and RecordNumber
                ' is not updated.
                If blnDisregardSSN Then

                    F1MaxRecNum = F1MaxRecNum + 1
                    FilePut(F1, Desc2, F1MaxRecNum)

                Else
                    ss = Val(Desc2.SSNum)
                    ' A serial not yet in the master file is appended and registered, so a later
                    ' record with the same serial counts as a collision.
                    If RecordNumber(ss) = 0 Then
                        F1MaxRecNum = F1MaxRecNum + 1

                        FilePut(F1, Desc2, F1MaxRecNum)

                        RecordNumber(ss) = F1MaxRecNum

                    Else
                        ' Serial number collision, check designations
                        If Desc.Designation = Desc2.Designation Then

                            ' Do nothing for now.
                        Else
                            ' Different designations, different records.

                            F1MaxRecNum = F1MaxRecNum + 1

                            ' Find the next unused serial number.
                            ss = 1

                            ' This looks for the lowest unused serial, starting from 1, to
                            ' renumber the colliding record.
                            Do
                                If RecordNumber(ss) = 0 Then Exit Do
                                ss = ss + 1
                            Loop While ss <= 9999

                            Desc2.SSNum = Format(ss, "0000")

                            If ss > 0 Then
                                FilePut(F1, Desc2, F1MaxRecNum)
                            End If

                            RecordNumber(ss) = F1MaxRecNum

                        End If
                    End If
                End If
            End If

            ' The master file is limited to 9999 records. FileClose with no arguments closes every
            ' open file, including F1.
            If F1MaxRecNum = 9999 Then
                ErrMsg = "Main file is full!"
                FileClose()
                Exit Sub
            End If

        Next j


        'Close away files.
        FileClose(F2)

        Exit Sub
ErrHand:
        ErrMsg = "Error opening " & TempDesFile
    End Sub
	
End Module
