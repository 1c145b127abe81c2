' Normalizes free-form description text and word-wraps it into an array of lines of at most 70
' characters, along with small helpers used around it. FormatTextTo70Char rewrites common
' abbreviations and separators, then scans character by character. It holds the current word in
' one buffer and the line being built in another, keeps parenthesized groups and triple-dash runs
' together, and adds a " " line after each paragraph break. PidsOnly and GetPidArray turn typed
' text into lists of PIDs; GetPidArray collects the text through a modal frmEdit dialog and can
' expand a range. The remaining routines read BIOS data through WMI, read and write browser
' emulation registry values, map an email domain to an agency symbol and test a stamping string
' for two dates.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module modWriteDesc

    Sub FormatTextTo70Char(ByVal strOrigText As String, ByRef arrFmttedText() As String, Optional ByVal strStateAbbr As String = "", Optional ByVal strCountyNumber As String = "")

        ReDim arrFmttedText(0)
        Dim tempchar As String = ""
        Dim intUdim As Integer
        Dim strErrMsg As String = ""
        Dim strStateFromZip As String = ""
        Dim intIdx As Integer
        Dim intStop As Integer
        Dim intEnd As Integer
        Dim strLastLine As String = ""
        Dim strFullLine As String = ""
        Dim strTmpBuff As String = ""
        If strStateAbbr <> "" Then
            GetState(strStateFromZip, strStateAbbr, strErrMsg)
            If strErrMsg <> "" Then
                strStateFromZip = ""
            End If
        End If

        ' After CR removal, LF is the only line break. The double-LF collapse runs once, so three
        ' LFs in a row become two and still give two paragraph breaks.
        strOrigText = Replace(strOrigText, vbCr, "")
        strOrigText = Replace(strOrigText, " ,", ",")
        strOrigText = Replace(strOrigText, " . ", ". ")
        strOrigText = Replace(strOrigText, vbLf & vbLf, vbLf)
        strOrigText = Trim(strOrigText)
        strOrigText = Replace(strOrigText, vbLf & "OWNERSHIP", "OWNERSHIP")

        strOrigText = Replace(strOrigText, "OWNERSHIP  ", "OWNERSHIP--")
        strOrigText = Replace(strOrigText, "OWNERSHIP - ", "OWNERSHIP--")
        strOrigText = Replace(strOrigText, "OWNERSHIP- ", "OWNERSHIP--")
        strOrigText = Replace(strOrigText, "OWNERSHIP---", "OWNERSHIP--")
        If strStateFromZip <> "" Then
            strOrigText = Replace(strOrigText, "OWNERSHIP-" & strStateFromZip, "OWNERSHIP--" & strStateFromZip)
        End If
        strOrigText = Replace(strOrigText, ". OWNERSHIP--", ".  OWNERSHIP--")
        strOrigText = Replace(strOrigText, ".OWNERSHIP--", ".  OWNERSHIP--")
        strOrigText = Replace(strOrigText, "TRIANGULATION-STATION", "TRIANGULATION STATION")
        strOrigText = Replace(strOrigText, " NO.  ", " NO. ")
        strOrigText = Replace(strOrigText, " MR.  ", " MR. ")
        strOrigText = Replace(strOrigText, "U.S.C. AND G.S.", "CGS")
        strOrigText = Replace(strOrigText, "USC&GS", "CGS")
        ' Only digits 1 to 8 get a space inserted after "NO."; "NO.9" and "NO.0" are left as
        ' typed.
        strOrigText = Replace(strOrigText, "NO.1", "NO. 1")
        strOrigText = Replace(strOrigText, "NO.2", "NO. 2")
        strOrigText = Replace(strOrigText, "NO.3", "NO. 3")
        strOrigText = Replace(strOrigText, "NO.4", "NO. 4")
        strOrigText = Replace(strOrigText, "NO.5", "NO. 5")
        strOrigText = Replace(strOrigText, "NO.6", "NO. 6")
        strOrigText = Replace(strOrigText, "NO.7", "NO. 7")
        strOrigText = Replace(strOrigText, "NO.8", "NO. 8")

        ' VB Trim removes spaces, not LFs, so trailing LFs are stripped here. Otherwise the text
        ' would end in an extra paragraph break and a " " line.
        Do While Right(strOrigText, 1) = vbLf
            strOrigText = Left(strOrigText, Len(strOrigText) - 1)
        Loop

        ' Starting at -1 makes the first append land at index 0.
        intUdim = -1
        strOrigText = Replace(strOrigText, "TELEPHONE---", "TELEPHONE: ")
        strOrigText = Replace(strOrigText, "ATTN---", "ATTN: ")
        ' Longer patterns come first so no dashes are left over. If "NOTE--" ran before "NOTE---",
        ' the text "NOTE---" would become "NOTE--" instead of "NOTE-".
        strOrigText = Replace(strOrigText, "--NOTE-- ", "NOTE-")
        strOrigText = Replace(strOrigText, "--NOTE--", "NOTE-")
        strOrigText = Replace(strOrigText, "--NOTE", "NOTE")
        strOrigText = Replace(strOrigText, "NOTE---", "NOTE-")
        strOrigText = Replace(strOrigText, "NOTE--", "NOTE-")
        strOrigText = Replace(strOrigText, "NOTE - ", "NOTE-")
        strOrigText = Replace(strOrigText, "NOTE  ", "NOTE-")
        strOrigText = Replace(strOrigText, "NOTE- ", "NOTE-")
        ' The replace runs once, so "..." becomes "..". Trace: the first pair turns into ".", and
        ' the leftover dot is appended after it.
        strOrigText = Replace(strOrigText, "..", ".")
        strOrigText = Replace(strOrigText, "U.  S.  ", "US ")

        ' strTmpBuff collects the current word and strLastLine the line being built. A word is
        ' committed on a space, "(", "---", LF or "$", and it joins the line only if line + space
        ' + word is under 71 characters; otherwise the line is emitted and the word starts a new
        ' one.
        For intIdx = 1 To Len(strOrigText)
            tempchar = Mid(strOrigText, intIdx, 1)
            Select Case tempchar
                'tracks a space
                Case "<", ">", "[", "]", "|", """", "{", "}", "~", "^", "@", Chr(246), Chr(248), Chr(251)
                    ' These symbols become a space inside the word buffer. They do not end the
                    ' word.
                    strTmpBuff = strTmpBuff & " "
                Case "!", "%"
                    'for some reason, these characters mess up the reading in listview box
                Case "?"
                Case vbCr
                    MsgBox("")
                ' LF and "$" are both hard breaks. If the pending word fits, it finishes the line.
                ' If not, the line and the word are emitted as separate entries. A " " entry then
                ' marks the gap between paragraphs.
                Case vbLf, "$"
                    'tracks a need for a line feed
                    If Len(strLastLine & " " & strTmpBuff) < 71 Then
                        strLastLine = Trim(strLastLine)
                        strLastLine = Trim(strLastLine & " " & strTmpBuff)
                        intUdim = intUdim + 1
                        ReDim Preserve arrFmttedText(intUdim)
                        arrFmttedText(intUdim) = strLastLine
                    Else
                        strLastLine = Trim(strLastLine)
                        intUdim = intUdim + 1
                        ReDim Preserve arrFmttedText(intUdim)
                        arrFmttedText(intUdim) = strLastLine
                        intUdim = intUdim + 1
                        ReDim Preserve arrFmttedText(intUdim)
                        arrFmttedText(intUdim) = strTmpBuff
                    End If
                    intUdim = intUdim + 1
                    ReDim Preserve arrFmttedText(intUdim)
                    arrFmttedText(intUdim) = " "
                    strLastLine = ""
                    strTmpBuff = ""
                Case " "
                    'tracks the space charcater
                    If strTmpBuff = "" Then
                        If Len(strLastLine & " ") < 71 Then
                            strLastLine = strLastLine & " "
                        Else
                            intUdim = intUdim + 1
                            ReDim Preserve arrFmttedText(intUdim)
                            arrFmttedText(intUdim) = Trim(strLastLine)
                            strLastLine = ""
                        End If
                    Else
                        If Len(strLastLine & " " & strTmpBuff) < 71 Then
                            ' If the line already ends in a space pair such as ", ", the word is
                            ' appended without another space. So "A,  B" becomes "A, B", while
                            ' "END.  NEXT" keeps both spaces because ". " is not in the list.
                            If Right(strLastLine, 2) = "  " Or Right(strLastLine, 2) = ", " Or Right(strLastLine, 2) = ") " Then
                                strLastLine = LTrim(strLastLine & strTmpBuff)
                            Else
                                strLastLine = LTrim(strLastLine & " " & strTmpBuff)
                            End If
                        Else
                            intUdim = intUdim + 1
                            ReDim Preserve arrFmttedText(intUdim)
                            arrFmttedText(intUdim) = Trim(strLastLine)
                            strLastLine = strTmpBuff
                        End If
                        strTmpBuff = ""
                    End If
                Case "("
                    ' A pending word is placed first, and intIdx is stepped back so the For loop
                    ' handles the same "(" again with an empty buffer.
                    If strTmpBuff <> "" Then
                        If Len(strLastLine & " " & strTmpBuff) < 71 Then
                            strLastLine = LTrim(strLastLine & " " & strTmpBuff)
                            strLastLine = Replace(strLastLine, "),  (", "), (")
                        Else
                            intUdim = intUdim + 1
                            ReDim Preserve arrFmttedText(intUdim)
                            arrFmttedText(intUdim) = Trim(strLastLine)
                            strLastLine = strTmpBuff
                        End If
                        strTmpBuff = ""
                        intIdx = intIdx - 1
                    Else
                        ' InStr returns 0 when there is no ")" at or after the "(", so that "(" is
                        ' treated as an ordinary character.
                        intEnd = InStr(intIdx, strOrigText, ")")
                        If intEnd < intIdx Then
                            strTmpBuff = strTmpBuff & tempchar
                        Else
                            ' The whole group, plus a directly following "." or "," is taken as
                            ' one unit. Setting intIdx to intEnd makes the loop resume after it.
                            strTmpBuff = Mid(strOrigText, intIdx, intEnd - intIdx + 1)
                            If Mid(strOrigText, intEnd + 1, 1) = "." Or Mid(strOrigText, intEnd + 1, 1) = "," Then
                                strTmpBuff = strTmpBuff & Mid(strOrigText, intEnd + 1, 1)
                                intEnd = intEnd + 1
                            End If
                            If Len(strLastLine & " " & strTmpBuff) < 71 Then
                                strLastLine = LTrim(strLastLine & " " & strTmpBuff)
                                strLastLine = Replace(strLastLine, "),  (", "), (")
                                intIdx = intEnd
                                strTmpBuff = ""
                            Else
                                ' A group of under 11 characters that does not fit starts the next
                                ' line whole. A longer group puts just "(" in the buffer, and the
                                ' rest is scanned character by character so it can wrap inside.
                                If Len(strTmpBuff) < 11 Then
                                    intUdim = intUdim + 1
                                    ReDim Preserve arrFmttedText(intUdim)
                                    arrFmttedText(intUdim) = Trim(strLastLine)
                                    strLastLine = strTmpBuff
                                    intIdx = intEnd
                                    strTmpBuff = ""
                                Else
                                    strTmpBuff = "("
                                End If
                            End If
                        End If
                    End If

                Case "-"
                    ' A "---" opens a run that is kept together up to the next "---". Any pending
                    ' word is placed first.
                    If Mid(strOrigText, intIdx, 3) = "---" Then
                        If Len(strLastLine & " " & strTmpBuff) < 71 Then
                            strLastLine = LTrim(strLastLine & " " & strTmpBuff)
                        Else
                            intUdim = intUdim + 1
                            ReDim Preserve arrFmttedText(intUdim)
                            arrFmttedText(intUdim) = Trim(strLastLine)
                            strLastLine = strTmpBuff
                        End If
                        strTmpBuff = ""
                        ' intStop is the position of the closing run's last dash. If no closing
                        ' "---" exists, InStr gives 0, so intStop is 2. The run is also rejected
                        ' when it ends more than 53 characters past its start, and the dash is
                        ' then buffered like any other character.
                        intStop = InStr(intIdx + 3, strOrigText, "---") + 2
                        If intStop < intIdx Or intStop > intIdx + 53 Then
                            strTmpBuff = strTmpBuff & tempchar
                        Else
                            If Mid(strOrigText, intStop + 1, 1) = "," Then
                                intStop = intStop + 1
                            End If
                            ' The run is attached with no space in between. Trace for "A ---B---
                            ' C": the line is "A" and the run is positions 3 to 9, giving
                            ' "A---B---". Scanning then resumes at the space after it.
                            strTmpBuff = Mid(strOrigText, intIdx, intStop - intIdx + 1)
                            If Len(strLastLine & strTmpBuff) < 71 Then
                                strLastLine = LTrim(strLastLine & strTmpBuff)
                            Else
                                intUdim = intUdim + 1
                                ReDim Preserve arrFmttedText(intUdim)
                                arrFmttedText(intUdim) = Trim(strLastLine)
                                strLastLine = strTmpBuff
                            End If
                            strTmpBuff = ""
                            intIdx = intStop
                        End If
                    Else
                        strTmpBuff = strTmpBuff & tempchar
                    End If
                Case Else
                    strTmpBuff = strTmpBuff & tempchar
            End Select
        Next

        ' Flushes whatever word and line remain after the last character, using the same
        ' 70-character test.
        If Trim(strLastLine) <> "" Or Trim(strTmpBuff) <> "" Then
            If Len(strLastLine & " " & strTmpBuff) < 71 Then
                strLastLine = LTrim(strLastLine & " " & strTmpBuff)
                intUdim = intUdim + 1
                ReDim Preserve arrFmttedText(intUdim)
                arrFmttedText(intUdim) = Trim(strLastLine)
            Else
                intUdim = intUdim + 1
                ReDim Preserve arrFmttedText(intUdim)
                arrFmttedText(intUdim) = Trim(strLastLine)
                strLastLine = strTmpBuff
                intUdim = intUdim + 1
                ReDim Preserve arrFmttedText(intUdim)
                arrFmttedText(intUdim) = strTmpBuff
            End If
        End If

        ' Only the final entry is trimmed. A trailing " " paragraph marker, left when the text
        ' ends in "$", becomes an empty string.
        arrFmttedText(UBound(arrFmttedText)) = Trim(arrFmttedText(UBound(arrFmttedText)))
    End Sub

    ''' <summary>
    ''' The email is lowercased and matched by substring. The first matching domain wins, and an
    ''' unmatched address gives an empty string.
    ''' </summary>
    Function GetAgcySymbFromEmail(ByVal strEmail As String) As String

        strEmail = LCase(strEmail)
        If InStr(strEmail, "ardot.gov") > 0 Then
            Return "AZDT"
            'As of 08/19/2020 the email domain changed to state.mn.us
        ElseIf InStr(strEmail, "state.mn.us") > 0 Then
            Return "MNDT"
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Late-bound WMI query. Returns the trimmed value of the first Win32_BIOS instance whose named
    ''' property is not Nothing, or an empty string if none has it.
    ''' </summary>
    Function GetBiosProperty(ByVal wmiProperty As String)
        Dim biosVer As Object = String.Empty
        Dim biosClass As Object = New System.Management.ManagementClass("Win32_BIOS")
        Dim biosInstances As Object = biosClass.GetInstances
        For Each i As Object In biosInstances
            If i(wmiProperty) IsNot Nothing Then
                biosVer = i(wmiProperty).ToString
                Exit For
            End If
        Next
        Return biosVer.Trim
    End Function
    ''' <summary>
    ''' Reads four version values and keeps the highest integer part before the first dot; for
    ''' example "11.0.19041" gives 11. A missing or unparsable value adds nothing, so the result is
    ''' 0 if none parse.
    ''' </summary>
    Function GetBrowserVersion() As Integer
        Dim key As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Internet Explorer"
        Dim valueNames As String() = {"svcVersion", "svcUpdateVersion", "Version", "W2kVersion"}
        Dim ret As Integer = 0
        Dim tempObj As Object
        Dim tempStr As String
        For i As Integer = 0 To valueNames.Length - 1
            tempObj = Microsoft.Win32.Registry.GetValue(key, valueNames(i), "0")
            tempStr = System.Convert.ToString(tempObj)
            If tempStr IsNot Nothing Then
                Dim idx As Integer = tempStr.IndexOf("."c)
                If idx > 0 Then
                    tempStr = tempStr.Substring(0, idx)
                End If
                Dim num As Integer = 0
                If Integer.TryParse(tempStr, num) Then
                    ret = Math.Max(ret, num)
                End If
            End If
        Next
        Return ret
    End Function


    ''' <summary>
    ''' The same value is written for the plain executable name and for its .vshost.exe name, so
    ''' both processes get the setting.
    ''' </summary>
    Sub FixBrowserVersion(ByVal appName As String, ByVal ieVer As Integer)
        FixBrowserVersion_Internal("HKEY_CURRENT_USER", appName & System.Convert.ToString(".exe"), ieVer)
        FixBrowserVersion_Internal("HKEY_CURRENT_USER", appName & System.Convert.ToString(".vshost.exe"), ieVer)
    End Sub

    Private Sub FixBrowserVersion_Internal(ByVal root As String, ByVal appName As String, ByVal ieVer As Integer)
        Try
            Dim regKey As String
            ' Writes only under HKEY_CURRENT_USER, at the Wow6432Node path.
            regKey = root & System.Convert.ToString("\Software\Wow6432Node\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION")
            Microsoft.Win32.Registry.SetValue(regKey, appName, ieVer)
        Catch ex As Exception
            MessageBox.Show("You have to be administrator to run start this process. Please close the software. Right click on the iGiftCard icon and select RUN AS ADMINISTRATOR .", "Administrator", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Pipes, LFs, CRs and tabs all become spaces before splitting. Only tokens that pass
    ''' isValidPID are kept, each followed by LF. strPids is passed ByRef but is not changed.
    ''' </summary>
    Function PidsOnly(ByRef strPids As String) As String

        Dim strTmpPids As String = strPids
        strTmpPids = Replace(strTmpPids, "|", " ")
        strTmpPids = Replace(strTmpPids, vbLf, " ")
        strTmpPids = Replace(strTmpPids, vbCr, " ")
        strTmpPids = Replace(strTmpPids, vbTab, " ")
        Dim arrPids() As String
        arrPids = Split(strTmpPids, " ")

        strTmpPids = ""
        Dim intIdx As Integer
        For intIdx = LBound(arrPids) To UBound(arrPids)
            If isValidPID(arrPids(intIdx)) Then
                strTmpPids = strTmpPids & arrPids(intIdx) & vbLf
            End If
        Next
        strTmpPids = Trim(strTmpPids)

        Return strTmpPids
    End Function


    '   Returns a String Array with the Pids from strOrigPids
    '   if range of Pids is entered, i.e. mm1111-mm1122, then
    '   they will be added to the collection.
    Sub GetPidArray(ByRef arrPids() As String, ByVal strOrigPids As String)
        ' If the dialog is canceled or returns no text, arrPids is left exactly as the caller
        ' passed it.
        Dim strPids As String = ""
        Dim frmEdit As New frmEdit
        Dim strStrt As String = ""
        Dim strStop As String = ""
        Dim intStrt As Integer
        Dim intStpt As Integer
        Dim intIdx As Integer
        With frmEdit
            .Name = "dlgInput"
            .WindowState = FormWindowState.Normal
            If .WindowState = FormWindowState.Normal Then
                .Width = 70
                .Top = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height \ 4
                .Left = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - .Width) \ 2
                .Height = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height \ 2
            End If
            .EditFileMode = "PIDList"
            .EditFileName = ""
            .Text = "Enter Pids:"
            .txtEdit.Text = strOrigPids
            .intRows = 10
            .ShowDialog()
            If .Tag = "Canceled" Then
                .Dispose()
                Exit Sub
            End If
        End With
        ' The text is uppercased, CRs are dropped and RemSpaces is applied. Then a single trailing
        ' LF is removed so Split does not produce an empty last element.
        strPids = UCase(frmEdit.txtEdit.Text)
        frmEdit.Dispose()
        strPids = Replace(strPids, vbCr, "")
        strPids = RemSpaces(strPids)
        If Right(strPids, 1) = vbLf Then
            strPids = Left(strPids, Len(strPids) - 1)
        End If
        If strPids = "" Then
            Return
        End If
        ' Any dash makes the first six and last six characters the endpoints. With matching
        ' two-letter prefixes and a higher stop number, the range is expanded with 4-digit
        ' numbers; for example "MM1111-MM1113" gives MM1111, MM1112 and MM1113. Otherwise the text
        ' is split on LF unchanged.
        If InStr(strPids, "-") > 0 Then
            strStrt = Left(strPids, 6)
            strStop = Right(strPids, 6)
            If Left(strStrt, 2) = Left(strStop, 2) Then
                intStrt = Val(Mid(strStrt, 3))
                intStpt = Val(Mid(strStop, 3))
                If intStpt > intStrt Then
                    strPids = ""
                    For intIdx = intStrt To intStpt
                        strPids = strPids & Left(strStrt, 2) & intIdx.ToString("0000") & vbLf
                    Next
                    strPids = Left(strPids, Len(strPids) - 1)
                End If
            End If
        End If
        arrPids = Split(strPids, vbLf)
    End Sub

    ''' <summary>
    ''' Needs at least three space-separated tokens, and at least two of them must pass isValidDate.
    ''' A string made of exactly two valid dates still returns False.
    ''' </summary>
    Function isTwoDates(ByVal strStamping) As Boolean

        If InStr(strStamping, " ") = 0 Then
            Return False
        End If

        Dim arrStamping() As String
        Dim intIdx, intCnt As Integer

        arrStamping = Split(strStamping, " ")

        If UBound(arrStamping) < 2 Then
            Return False
        End If

        ' intCnt starts at 0 by default and counts the tokens that pass isValidDate.
        For intIdx = LBound(arrStamping) To UBound(arrStamping)
            If isValidDate(arrStamping(intIdx)) Then
                intCnt = intCnt + 1
            End If
        Next

        If intCnt < 2 Then
            Return False
        Else
            Return True
        End If

    End Function


End Module
