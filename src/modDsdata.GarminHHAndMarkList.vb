Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modDsdata

    Public Sub ConvertGarminHH()

        ' This procedure converts waypoint files exported from Garmin's MapSource
        ' software into SDAT files for import into Fieldlog and HH2. The exported
        ' file should be a text file with each line ending with a CR/LF. Each line
        ' contains the waypoint name (6 characters required), description (any
        ' length), latitude and longitude (in that order, any format, the format
        ' doesn't matter), and the symbol used for the waypoint in MapSource. Field
        ' separators should be tabs. Geocache data can also be exported for use by
        ' GPS receivers that support that data
        '
        ' A header line is required which identifies field positions. The name field
        ' should be designated as "Name", the type field (which contains the symbol)
        ' as "Type", and the position pair (latitude and longitude) as "Position".
        ' These values must be in tabs 2, 4, and 5, respectively. Each field should
        ' be surrounded by double quotes. Before saving the export file, set the
        ' grid to Lat/Lon (the default Garmin grid). Then export the file as a tab-
        ' delimited text file. I'm not sure that the datum setting is correct in
        ' curdatum; set it to NAD83 (WGS84 might be OK too, I don't recall).
        Const FCNAM As String = "ConvertGarminHH"
        Dim strArr() As String, curdatum As String = ""
        Dim f1 As Short, f2 As Short, ynhdr As Boolean
        Dim curgrid As String = "", infname As String = ""
        Dim outfname As String = "", linein As String = "", response As Short
        Dim rcvagc As String = ""
        Dim strlat As String = "", strlon As String = ""
        On Error GoTo ErrTrap
        'Get the name of the exported file
        infname = GetSetting(My.Application.Info.Title, "Settings", "LastDesDirectory", "")
        With frmMain.OFD1
            .Filter = "Text Files (*.txt)|*.txt"
            .Title = "Open Garmin Waypoint Text File"
            If System.IO.Directory.Exists(infname) Then
                .InitialDirectory = infname
            Else
                .InitialDirectory = "c:\"
            End If
            .FileName = ""
            .DefaultExt = "txt"
            .ShowDialog()
            infname = .FileName
        End With
        ' Cancelling the dialog leaves FileName empty.
        If infname = "" Then Exit Sub
        'Get the output file
        outfname = GetPathFNameWOExt(infname) & "-hh.txt"
        If System.IO.File.Exists(outfname) Then
            response = MsgBox("File exists." & vbCrLf & "Overwrite?", vbYesNo, "Convert Garmin to HH")
            If response = vbNo Then Exit Sub
        End If
        'Get receiving agency
        rcvagc = GetSetting(My.Application.Info.Title, "Settings", "RecAgcy", "SOLMEZO")
        rcvagc = UCase(InputBox("Enter Agency Symbol:", "Convert Garmin TO HH", rcvagc))
        SaveSetting(My.Application.Info.Title, "Settings", "RecAgcy", rcvagc)
        'Valid file, so open it
        f1 = FreeFile()
        FileOpen(f1, infname, OpenMode.Input)
        f2 = FreeFile()
        ' Output mode empties an existing file, so rejecting the input later still leaves an empty
        ' output file.
        FileOpen(f2, outfname, OpenMode.Output)
        'First find header line and determine grid, datum and column containing GPS symbol
        While Not EOF(f1)
            linein = LineInput(f1)
            If linein = "" Then
                'Do nothing
            ElseIf Split(linein, vbTab)(0) = "Grid" Then
                curgrid = Split(linein, vbTab)(1)
            ElseIf Split(linein, vbTab)(0) = "Datum" Then
                curdatum = Split(linein, vbTab)(1)
            ElseIf Split(linein, vbTab)(0) = "Header" Then
                'Verify header
                strArr = Split(linein, vbTab)
                ' A header line with fewer than five tab fields raises an error and goes to
                ' ErrTrap.
                If strArr(1) = "Name" And strArr(3) = "Type" And strArr(4) = "Position" Then
                    ynhdr = True
                End If
            ElseIf Split(linein, vbTab)(0) = "Waypoint" Then
                'Verify grid, datum and header
                If curgrid <> "Lat/Lon hddd" & Chr(176) & "mm'ss.s""" Then
                    FileClose(f1, f2)
                    MsgBox("Invalid grid!", vbCritical, "Convert Garmin to HH")
                    Exit Sub
                ElseIf curdatum <> "NAD83" Then
                    FileClose(f1, f2)
                    MsgBox("Invalid datum!", vbCritical, "Convert Garmin to HH")
                    Exit Sub
                ElseIf Not ynhdr Then
                    FileClose(f1, f2)
                    MsgBox("Invalid data format!", vbCritical, "Convert Garmin to HH")
                    Exit Sub
                End If
                'Generate output file
                strlat = Left(Split(linein, vbTab)(4), 11) 'Trim final character
                strlat = Replace(strlat, " ", "")
                strlon = Mid(Split(linein, vbTab)(4), 13)
                strlon = Replace(strlon, " ", "")
                ' A longitude left with 9 characters gets a 0 after its first character, padding
                ' the degrees to three digits so it is 10 characters long.
                If Len(strlon) = 9 Then strlon = Left(strlon, 1) & "0" & Mid(strlon, 2)
                ' Only waypoints with a 6-character name are written, and only if the first 9
                ' characters of the description do not parse as a date. Other waypoints are
                ' skipped without notice.
                If Len(Split(linein, vbTab)(1)) = 6 And Not IsDate(Left(Split(linein, vbTab)(2), 9)) Then
                    ' Print adds no line break, so these three calls build one record:
                    ' name|DESCRIPTION|lat|lon|HH2|agency.
                    Print(f2, Split(linein, vbTab)(1) & "|" & UCase(Split(linein, vbTab)(2)) & "|")
                    Print(f2, strlat & "|" & strlon & "|")
                    PrintLine(f2, "HH2|" & rcvagc)
                End If
            End If
        End While
        FileClose(f1, f2)
        MsgBox("Conversion complete!", MsgBoxStyle.OkOnly, "Convert Garmin Waypoint File")

        Exit Sub

        ' ****************************************************************************
ErrTrap:
        ' With no arguments, FileClose closes every file opened by this module.
        FileClose()
        MsgBox(Err.Description)
    End Sub
    Public Sub GetMarkListing(ByRef DsDataFileName As String, ByRef arrList() As String)

        'This procedure changes the arrList array to show
        'all of the marks in the DSDATA file. It:
        '- identifies the marks in the file

        Dim f5 As Short : Dim strln As String : Dim mn As Short

        f5 = FreeFile()
        FileOpen(f5, DsDataFileName, OpenMode.Input)
        Do While Not EOF(f5)
            strln = LineInput(f5)
            ' A mark line has DESIGNAT in columns 10-17. The entry is columns 2-7 plus columns
            ' 25-54.
            If Mid(strln, 10, 8) = "DESIGNAT" Then
                mn = mn + 1
                ' Entries start at index 1. If no mark is found, arrList is left as passed in.
                ReDim Preserve arrList(mn)
                arrList(mn) = Mid(strln, 2, 6) & " " & Mid(strln, 25, 30)
            End If
        Loop
        FileClose(f5)

    End Sub

End Module
