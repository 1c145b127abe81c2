' Fills the shared Desc record for one PID from inventory data, optional vertical data and an
' optional geoid height, looks up a monument category code in a support file, and compacts the
' random-access description file. GetMkData loads the module-level Desc, and Compress uses that
' same Desc as its read/write buffer, so running Compress replaces whatever GetMkData loaded.
' Compress also rebuilds RecordNumber, which maps each SSNum to its new record position, before
' calling ReIndex. FixFrac is a standalone string conversion.
Option Strict Off
Option Explicit On
Partial Module modWriteDesc


    ''' <summary>
    ''' Receives number in string as real number, splits and rewrites with specified decimals and fraction.
    ''' Ex. 4-1/3 ft becomes "4.3" as the number of specified decimals.
    ''' The rounding is made without regard to the units used.
    ''' </summary>
    ''' <param name="strNumber">Number in string format, representing a measurement, could be negative</param>
    ''' <param name="Decimals">Decimal places for the answer</param>
    ''' <remarks>No need to know the system, it just makes a pure local transformation</remarks>
    Private Sub FixFrac(ByRef strNumber As String, ByRef Decimals As Short)

        Dim DFract, Numerator, Denominator, sngNumber As Single
        Dim strFract, strInteger, DecStr As String
        Dim Dash, Slash As Short
        strFract = ""
        strInteger = ""
        DecStr = ""
        ' With Resume Next, a failing statement is skipped instead of raised, so strNumber can
        ' come back unchanged.
        On Error Resume Next

        'Decimal format
        DecStr = New String("#"c, 4) & "." & New String("0"c, Decimals)

        ' The search starts at position 2 so a leading minus sign is not taken as the
        ' whole-fraction separator: "-3-1/2" gives Dash 3, integer "-3" and fraction "1/2".
        Dash = InStr(2, strNumber, "-")
        If Dash > 1 Then '3-1/2
            strInteger = Left(strNumber, Dash - 1)
            strFract = Mid(strNumber, Dash + 1)
        Else
            strFract = strNumber
        End If

        Slash = InStr(2, strFract, "/")
        If Slash > 1 Then '3/8
            Numerator = Val(Left(strFract, Slash - 1))
            Denominator = Val(Mid(strFract, Slash + 1))
            ' A zero or negative denominator leaves DFract at 0, so "3-1/0" yields 3.
            If Denominator > 0 Then
                DFract = Numerator / Denominator
            End If
        Else
            DFract = Val(strFract)
        End If

        ' For a negative whole part the fraction is subtracted, so "-3-1/2" becomes -3 - 0.5 =
        ' -3.5 rather than -2.5.
        If Left(strInteger, 1) = "-" Then sngNumber = Val(strInteger) - DFract Else sngNumber = DFract + Val(strInteger)
        ' "####." plus Decimals zeros rounds to that many places, so 4-1/3 with Decimals 1 gives
        ' 4.333 and then "4.3". Because the integer digits are all "#", a value below 1 shows no
        ' leading zero, so 0.5 becomes ".5".
        strNumber = sngNumber.ToString(DecStr)
    End Sub

    ''' <param name="strPID">PID being passed</param>
    ''' <param name="ErrMsg">Error message, empty for successful execution</param>
    Public Sub GetMkData(ByRef strPID As String, ByRef ErrMsg As String, Optional ByVal blnVertical As Boolean = True, Optional ByVal blnGeoid As Boolean = True)

        Dim k As String = ""
        Dim Vectors() As String = New String(0) {}
        Dim ReturnData15() As String = New String(14) {}
        Dim ch() As String

        ' An empty PID returns at once without setting ErrMsg.
        If strPID = "" Then Exit Sub

        If Not isValidPID(strPID) Then
            ErrMsg = "Invalid PID!"
        Else
            ClearDescVariable()

            ' Fill Vectors with Inventory data, set by set
            GetIDBData(strPID, Vectors, 15, ErrMsg)
            If ErrMsg <> "" Then Exit Sub

            ' When blnVertical is False, ReturnData15 keeps its initial Nothing entries, so every
            ' vertical field below is loaded as empty.
            If blnVertical Then
                GetVDataForOne(strPID, ReturnData15, gblTimeOut, ErrMsg)
                If ErrMsg <> "" Then Exit Sub
            End If

            With Desc
                .UID = Vectors(1)
                .Designation = Vectors(2)
                k = Vectors(3)
                If Len(k) > 0 Then
                    ' Only a value containing a space is split; a single token goes to VMNum whole.
                    If InStr(k, " ") > 0 Then
                        ' Tokens are split on single spaces, so doubled spaces produce empty
                        ' tokens, and any token after the fourth is ignored.
                        ch = Split(k, " ")
                        .VMNum = ch(0)
                        .VMNum2 = ch(1)
                        If UBound(ch) > 1 Then .VMNum3 = ch(2)
                        If UBound(ch) > 2 Then .VMNum4 = ch(3)
                    Else
                        .VMNum = k
                    End If
                End If
                .Pid = Vectors(4)
                .AliasName = Vectors(5)
                .Country = Vectors(6)
                .State = Vectors(7)
                .County = Vectors(8)
                'Do not bring the Empe or EOrd Fields because they still have not been processed.
                .ETech = ReturnData15(9)
                .MonAgcySymbol = Vectors(9)
                .MonDate = Vectors(10)
                .RcvrDate = Vectors(11)
                .RcvrAgcySymbol = Vectors(12)
                .Condition = Vectors(13)
                .Satellite = Vectors(14)

                'Report what was found
                .SurfMkr = Vectors(15)
                ' Most two-letter codes starting with D map to "D", but "DP" is listed under "O".
                ' "F" and "I" map to "R", and any other value, including an empty one, falls to
                ' "L".
                Select Case Desc.SurfMkr
                    Case "DA", "DB", "DD", "DE", "DG", "DH", "DJ", "DK", "DM", "DO", "DQ", "DR", "DS", "DT", "DU", "DV", "DW"
                        .SurfCat = "D"
                    Case "A", "B", "C", "DP", "E", "G", "H", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "U", "T", "V", "W", "X", "Y", "Z", "J"
                        .SurfCat = "O"
                    Case "F", "I"
                        .SurfCat = "R"
                    Case Else
                        .SurfCat = "L"
                End Select
                .SurfMag = Vectors(16)
                .StabOver = Vectors(17)
                .SurfSet = Vectors(18)
                .SurfSetPhrase = Vectors(19)
                .LogoAgcyCode = Vectors(20)
                .Stamping = Vectors(21)
                .UdgMkr = Vectors(22)
                .UdgMag = Vectors(23)
                .UdgStab = Vectors(24)
                .UdgSet = Vectors(25)
                .UdgSetDate = Vectors(26)
                .RPDepth = Vectors(27)
                .SleeveDepth = Vectors(28)
                ' Mid(..., 2) drops the first character. For the current coordinates, that
                ' character is kept separately as the hemisphere.
                .Lat27 = Mid(Vectors(29), 2)
                .Lon27 = Mid(Vectors(30), 2)
                .Hemi1 = Left(Vectors(31), 1)
                .Latitude = Mid(Vectors(31), 2)
                .Hemi2 = Left(Vectors(32), 1)
                .Longitude = Mid(Vectors(32), 2)
                .ModGrav = ReturnData15(14)

                .OHt = ReturnData15(2)
                .HSource = Vectors(33)
                .HOrder = Vectors(34)
                .HTech = Vectors(35)
                .RFP = Vectors(36)
                .RFPHeight = Vectors(37)

                .VDatum = ReturnData15(5)
                .VOrder = ReturnData15(12)
                .VClass = ReturnData15(13)
                .VObsDt = ReturnData15(7)
                .VSource = ReturnData15(3)
                .VTech = ReturnData15(9)
                ' RFPUnits is "CM" only when an RFP height exists. Otherwise it is two spaces.
                If Vectors(37) <> "" Then .RFPUnits = "CM" Else .RFPUnits = "  "

            End With

            If blnGeoid Then
                ' The geoid height is derived from the latitude and longitude strings just stored
                ' in Desc.
                GetGeoid(Desc.Latitude, Desc.Longitude, Desc.GHt)
                If ErrMsg <> "" Then Exit Sub
            End If
        End If

    End Sub

    Public Sub GetMonCatCode(ByRef MonType As String, ByRef MonCatCode As String)

        Dim iFile As Short
        Dim k As String

        MonCatCode = ""
        iFile = FreeFile()
        FileOpen(iFile, SupportFilePath & "Monument_Category.dat", OpenMode.Input)

        Do While Not EOF(iFile)

            k = LineInput(iFile)
            ' Each line holds the code in its first character and the category name from column 3
            ' on. The first line whose trimmed name equals MonType wins, and with no match
            ' MonCatCode stays empty.
            If Trim(Mid(k, 3)) = MonType Then
                MonCatCode = Left(k, 1)
                Exit Do
            End If

        Loop

        FileClose(iFile)

    End Sub

    Public Sub Compress(ByRef strDesFName As String, ByRef ErrMsg As String)

        Dim VBFileHndl, CPHndOut As Short
        Dim rclOut, RecLen, FSNum, FileSize As Integer

        On Error GoTo ErrHandler

        ErrMsg = ""
        VBFileHndl = FreeFile()
        RecLen = Len(Desc)
        ' The record count is the file length divided by the fixed record length of Desc.
        FileSize = FileLen(strDesFName) / RecLen

        ' An empty file is left untouched and ErrMsg stays empty.
        If FileSize <> 0 Then

            'big problem here if file is readonly. Handled but ugly
            FileOpen(VBFileHndl, strDesFName, OpenMode.Random, , OpenShare.Shared, RecLen)
            CPHndOut = FreeFile()
            FileOpen(CPHndOut, "DesFile.tmp", OpenMode.Random, , OpenShare.Shared, RecLen)

            ' The map is cleared first so that entries for dropped records do not survive.
            Array.Clear(RecordNumber, 0, RecordNumber.Length)
            ' Record 1 is always copied, whatever its SSNum.
            FileGet(VBFileHndl, Desc, 1)
            Desc.Laplace = RemNull(Desc.Laplace)
            FilePut(CPHndOut, Desc, 1)
            rclOut = 1

            For FSNum = 2 To FileSize

                FileGet(VBFileHndl, Desc, FSNum)
                ' Records whose SSNum is zero or not numeric are dropped, and survivors are
                ' renumbered consecutively. For example, with record 2 having SSNum 0 and record 3
                ' having SSNum 5, the old record 3 becomes output record 2 and RecordNumber(5) =
                ' 2.
                If Val(Desc.SSNum) <> 0 Then
                    rclOut = rclOut + 1
                    Desc.Laplace = RemNull(Desc.Laplace)
                    FilePut(CPHndOut, Desc, rclOut)
                    RecordNumber(Val(Desc.SSNum)) = rclOut
                End If
            Next FSNum

            ' Both files must be closed before the original can be deleted and the temporary file
            ' renamed over it.
            FileClose(VBFileHndl, CPHndOut)

            Kill(strDesFName)
            Rename("DesFile.tmp", strDesFName)

            ' ReIndex runs only after the compacted file has taken the original name.
            ReIndex(strDesFName, ErrMsg)

        End If

        Exit Sub

ErrHandler:
        ' FileClose with no arguments closes every open file, and the error text is handed back in
        ' ErrMsg.
        FileClose()
        ErrMsg = Err.Description

    End Sub

End Module
