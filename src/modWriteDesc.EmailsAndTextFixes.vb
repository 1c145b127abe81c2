' Reads and rewrites the random-access description file named by DesFile, cleans up free
' description text, and fills a region combo box from Country.dat. GetEmails and DeleteVMNum both
' size records by Len(Desc), skip record 1 and load each later record into the shared Desc
' variable, so DesFile must name an existing file laid out in that record size. FlipDirection and
' ApostropheToFt split text on single spaces and return the edited text through their ByRef
' argument. LoadComboRegion picks countries, states or counties by cutting the file text at RA*,
' RB* and RC* markers.
Partial Module modWriteDesc

    Sub GetEmails(strSoftware As String, ByRef strReport As String, ByRef ErrMsg As String)
        Dim x As Short, NumRecs As Integer, n As Integer, z As Integer, strEmails(0) As String

        On Error GoTo ErrHand

        If DesFile = "" Then
            ErrMsg = "Please open a .des file!"
            Exit Sub
        End If

        NumRecs = Len(Desc)
        ' Record count is file length over record length, rounded to an Integer; a 1000-byte file
        ' with 100-byte records gives 10, so records 2 to 10 are read.
        n = FileLen(DesFile) / NumRecs
        If n > 1 Then
            x = FreeFile()
            FileOpen(x, DesFile, OpenMode.Random, , , NumRecs)

            For z = 2 To n
                FileGet(x, Desc, z)
                If Desc.Software = strSoftware And Trim(RemNull(Desc.SubmitEmail)) <> "" Then
                    ' Record 2 lands at index 0, so records that don't match leave empty slots in
                    ' the array.
                    ReDim Preserve strEmails(z - 2)
                    ' Addresses are stored with "~" in place of "@" and are restored here.
                    strEmails(z - 2) = Trim(Replace(Desc.SubmitEmail, "~", "@"))
                End If
            Next z
            FileClose(x)
            RemDupsAndBlanksInArray(strEmails, True, True)
            ' When n is 1 or less, strReport keeps whatever value the caller passed in.
            strReport = Join(strEmails, vbNewLine)
        End If

        Exit Sub
ErrHand:
        ' FileClose with no argument closes every open file, including the one opened above.
        FileClose()
        ErrMsg = Err.Description
    End Sub

    Sub FlipDirection(ByRef strDescText As String, dblMagDec As Double)
        Dim sVar() As String, x As Integer, v As Double, i As Double, ExpDir As String

        If Trim(strDescText) = "" Then Exit Sub
        If InStr(strDescText, " ") = 0 Then Exit Sub

        sVar = Split(strDescText, " ")
        ' Fewer than four words cannot hold a number followed by "DEG MAG" and a following word.
        If UBound(sVar) < 3 Then Exit Sub

        ' The loop stops two words before the end so that x + 2 always exists for the "Of" written
        ' below.
        For x = LBound(sVar) + 1 To UBound(sVar) - 2
            If sVar(x) = "DEG" And sVar(x + 1) = "MAG" Then
                If x > LBound(sVar) And x < UBound(sVar) Then
                    v = Val(sVar(x - 1))
                    v = v + dblMagDec
                    ' Adds the declination and then reverses the bearing: 30 with 10 gives 40,
                    ' then 220; 200 with 10 gives 210, then 30; -20 with 5 gives -15, then 165.
                    If v < 0 Then
                        v = v + 180
                    ElseIf v < 180 Then
                        v = v + 180
                    Else
                        v = v - 180
                    End If
                    i = DegToRad(v)
                    ExpDir = CompassDir(i)
                    ExpDir = ExpCompDir(ExpDir)
                    ' "45 DEG MAG NORTH" becomes the direction word, two blanks and "Of", with the
                    ' word after MAG overwritten.
                    sVar(x - 1) = ExpDir
                    sVar(x) = ""
                    sVar(x + 1) = ""
                    sVar(x + 2) = "Of"
                End If
            End If
        Next x

        strDescText = Join(sVar, " ")
        ' The two emptied words join as three spaces before "Of", which this collapses to one.
        strDescText = Replace(strDescText, "   Of", " Of")
    End Sub

    Sub ApostropheToFt(ByRef strDesctext As String)
        Dim sVar() As String, x As Integer
        If Trim(strDesctext) = "" Then Exit Sub
        If InStr(strDesctext, " ") = 0 Then Exit Sub

        sVar = Split(strDesctext, " ")
        ' Needs at least five words; the first word and the last two are never examined.
        If UBound(sVar) < 4 Then Exit Sub

        For x = LBound(sVar) + 1 To UBound(sVar) - 2
            If Right(sVar(x), 1) = "'" Then
                ' Replace changes every apostrophe in the word to " FT", so "10'" becomes "10 FT".
                If IsDirection(sVar(x + 1)) Or sVar(x - 1) = "PROJECTING" Or sVar(x - 1) = "RECESSED" Then
                    sVar(x) = Replace(sVar(x), "'", " FT")
                End If
            End If
        Next x

        strDesctext = Join(sVar, " ")
    End Sub

    Function DeleteVMNum() As Boolean
        Dim x As Integer, NumRecs As Integer, n As Integer, j As Integer

        x = FreeFile()
        NumRecs = Len(Desc)
        ' The error handler is set only after FreeFile and Len, so errors from those calls are not
        ' caught here.
        On Error GoTo ErrHand
        n = FileLen(DesFile) / NumRecs
        FileOpen(x, DesFile, OpenMode.Random, , , NumRecs)
        For j = 2 To n
            FileGet(x, Desc, j)
            ' All four fields are blanked in every record from 2 on, and each record is written
            ' back to the same position.
            Desc.VMNum = ""
            Desc.VMNum2 = ""
            Desc.VMNum3 = ""
            Desc.VMNum4 = ""
            FilePut(x, Desc, j)
        Next j

        FileClose(x)
        Return True
ErrHand:
        FileClose()
        Return False
    End Function

    Sub LoadComboRegion(ByRef cbo As ComboBox, strCboType As String, strRegion As String)
        Dim e As String = "", x As Integer, j As Short
        Dim mxlen As Integer, nextRB As Integer, strTemp As String = "", sCBOText As String = "", sVar() As String
        Dim strCountryText As String = ""

        sVar = New String() {""}

        On Error GoTo ErrHand

        sCBOText = Trim(cbo.Text)

        If strCboType = "Country" Then
            If Trim(sCBOText) = "" Then
                ' An empty Country box defaults to "US" as the text restored after loading.
                sCBOText = "US"
            End If
        End If

        If SupportFilePath = "" Then
            SupportFilePath = My.Application.Info.DirectoryPath & "\"
        End If

        FTS(SupportFilePath & "Country.dat", strCountryText, e)

        If e <> "" Then
            GoTo ErrHand
        End If

        cbo.Items.Clear()

        ' A blank strRegion leaves the list empty, so the box text is cleared further down.
        If Trim(strRegion) <> "" Then

            Select Case strCboType
                Case "Country"
                    ' Mid skips the leading "RA*;" so that each split piece begins with a country
                    ' name line.
                    sVar = Split(Mid(strCountryText, 5), "RA*;")
                Case "State"
                    If Trim(RemNull(strRegion)) = "" Then strRegion = "US"
                    nextRB = InStr(strCountryText, "RA*;" & strRegion)
                    ' The section starts on the line after the matching region header.
                    nextRB = InStr(nextRB, strCountryText, vbCrLf) + 2
                    x = InStr(nextRB, strCountryText, "RA*")
                    If x = 0 Then x = Len(strCountryText) + 1
                    ' Keeps only the lines between this country's header and the next "RA*"
                    ' marker or the end of the file.
                    strCountryText = Mid(strCountryText, nextRB, x - nextRB)
                    sVar = Split(Mid(strCountryText, 5), "RB*;")
                Case "County"
                    nextRB = InStr(strCountryText, "RB*;" & strRegion)
                    nextRB = InStr(nextRB, strCountryText, vbCrLf) + 2
                    x = InStr(nextRB, strCountryText, "RB*")
                    ' A county section ends at the next RB* or RA* marker, whichever comes first.
                    If InStr(nextRB, strCountryText, "RA*") > 0 AndAlso (x = 0 OrElse InStr(nextRB, strCountryText, "RA*") < x) Then x = InStr(nextRB, strCountryText, "RA*")
                    If x = 0 Then x = Len(strCountryText) + 1
                    strCountryText = Mid(strCountryText, nextRB, x - nextRB)
                    sVar = Split(strCountryText, "RC*;")
            End Select

            For x = LBound(sVar) To UBound(sVar)

                If strCboType = "Country" Then
                    ' Only the text before the first line break is kept as the entry name.
                    sVar(x) = Trim(Left(sVar(x), InStr(sVar(x), vbCrLf) - 1))
                    cbo.Items.Add(sVar(x))
                ElseIf strCboType = "State" Then
                    sVar(x) = Trim(Left(sVar(x), InStr(sVar(x), vbCrLf) - 1))
                    cbo.Items.Add(sVar(x))
                ElseIf strCboType = "County" Then
                    ' Drops the first four characters of each piece; pieces that end up blank are
                    ' not added.
                    sVar(x) = Mid(sVar(x), 5)
                    sVar(x) = Trim(Replace(sVar(x), vbCrLf, ""))
                    sVar(x) = Trim(Replace(sVar(x), vbCr, ""))
                    If Trim(sVar(x)) <> "" Then cbo.Items.Add(sVar(x))
                End If

                mxlen = Len(sVar(x))
                If mxlen > j Then
                    j = mxlen
                End If

            Next x

            If j > 0 Then
                ' At 9 pixels per character, a longest entry of 20 characters gives a drop-down
                ' width of 180.
                cbo.DropDownWidth = j * 9 'This value is based on a set font and size.
            End If

        End If
        If cbo.Items.Count = 0 Then
            cbo.Text = ""
        Else
            ' The earlier text is restored only when the list has items.
            cbo.Text = sCBOText
        End If

        cbo.SelectionStart = 0

        Exit Sub
ErrHand:

        ' Any failure, including a Country.dat read error, shows a message and records the error
        ' details.
        MsgBox("Unable To load " & strCboType & " combobox" & vbNewLine & e)
        SaveErrorInfo(Err.Description, e, "modFU", "LoadComboRegion")
    End Sub
End Module
