' Loads program settings from Melvolio.ini and Defaults.txt into shared fields, screens a set of
' leveling sight records for outliers, renumbers the records of inst.dat and rods.dat, and remaps
' point line numbers across two editor windows. HalprnLandscape works on fixed-column records. On
' each pass it flags the sight with the largest residual by writing R in column 85, until the
' remaining sights fall within a limit. The two menu handlers pass a path built from
' SupportFilePath to Renumber, and read the mRenumberOk field it sets to decide whether to
' confirm. SupportFilePath itself is set by CheckLoadFiles from Melvolio.ini, so the renumbering
' paths depend on that call having run.
Imports Microsoft.VisualBasic.ControlChars
Imports System.IO
Imports System.Math
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.PowerPacks.Printing
Imports System.Drawing.Printing

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Success flag for the last Renumber call: cleared on entry and set only when ATF reports no
    ''' error, so the menu handlers confirm only a completed write.
    ''' </summary>
    Private mRenumberOk As Boolean

    ''' <summary>
    ''' Records are read from index 2 up to intNumRecs, and any record with R in column 85 is
    ''' skipped. Columns 68-72 give the distance, column 59 holding F marks a forward sight and
    ''' anything else counts as back, and columns 74-83 give the value. Each pass recomputes
    ''' Min_dist, mean_elev and f_plus_b from the unflagged records, so Rec is changed in place and
    ''' the outputs reflect the last pass.
    ''' </summary>
    Private Sub HalprnLandscape(ByRef Rec() As String, ByRef intNumRecs As Short, ByRef Min_dist As Single, _
            ByRef mean_elev As Single, ByRef f_plus_b As Single)
        'Finds the minimum distance from the LEVS lines (Min_dist) and the means of the forward (f)
        'and back (b) elevations, i.e. it computes mean_elev and f_plus_b.
        Dim n_fore, n_back, krun As Short
        ' These tables are Static, so they keep their values between calls. Rows are indexed by
        ' order (1 to 3) and columns by class (0 to 2); row 0 stays zero.
        Static TLR(,) As Double = New Double(4, 3) {}
        Static Dim_Var_k_zhat(,) As Double = New Double(4, 3) {}
        Static Dim_Var_C_vert(,) As Double = New Double(4, 3) {}
        Dim krun_order, krun_class, k3, n_sights, krun_max As Short
        Dim C_Vert_k, s_avg_e, s_avg_rod_k3, Dim_Var_k_smed_3 As Double
        Dim z_hat_chain, t_level, t_student, Tdist_k3, f_b_limit, max_limit As Double

        Dim loop_2 As Boolean = False

        ' TLR(1,0) is zero only before the first fill, so the tables are loaded once per run.
        If TLR(1, 0) = 0.0 Then      'Before first pass, initialize array.
            TLR(1, 0) = 0.002 : TLR(1, 1) = 0.003 : TLR(1, 2) = 0.004
            TLR(2, 0) = 0.0084 : TLR(2, 1) = 0.006 : TLR(2, 2) = 0.008
            TLR(3, 0) = 0.012 : TLR(3, 1) = 0.0 : TLR(3, 2) = 0.0
            Dim_Var_k_zhat(1, 0) = 0.00095 : Dim_Var_k_zhat(1, 1) = 0.00095 : Dim_Var_k_zhat(1, 2) = 0.00126
            Dim_Var_k_zhat(2, 0) = 0.00253 : Dim_Var_k_zhat(2, 1) = 0.0019 : Dim_Var_k_zhat(2, 2) = 0.00253
            Dim_Var_k_zhat(3, 0) = 0.00379 : Dim_Var_k_zhat(3, 1) = 0.0 : Dim_Var_k_zhat(3, 2) = 0.0
            Dim_Var_C_vert(1, 0) = 0.00036 : Dim_Var_C_vert(1, 1) = 0.0004 : Dim_Var_C_vert(1, 2) = 0.001
            Dim_Var_C_vert(2, 0) = 0.0015 : Dim_Var_C_vert(2, 1) = 0.001 : Dim_Var_C_vert(2, 2) = 0.0015
            Dim_Var_C_vert(3, 0) = 0.002 : Dim_Var_C_vert(3, 1) = 0.0 : Dim_Var_C_vert(3, 2) = 0.0
        End If

        ' A zero or non-numeric order falls back to row 1; the class is used unchecked as the
        ' column index.
        krun_order = Val(gblVOrder) : krun_class = Val(gblVClass)    '1st order class i
        If krun_order = 0 Then krun_order = 1

        ' 99.9 is the starting minimum, so it is what remains if every record is already flagged.
        Min_dist = 99.9
        Do While loop_2 = False
            Min_dist = 99.9 : s_avg_e = 0.0 : n_fore = 0 : s_avg_rod_k3 = 0.0 : n_back = 0 : f_plus_b = 0.0
            '4. Find avg elev and dist of forward and RM sights. If only one, then SPECIAL additional process: Go to 5
            For krun = 2 To intNumRecs
                If Mid(Rec(krun), 85, 1) <> "R" Then
                    If Val(Mid(Rec(krun), 68, 5)) < Min_dist Then Min_dist = Val(Mid(Rec(krun), 68, 5))
                    If Mid(Rec(krun), 59, 1) = "F" Then
                        s_avg_e = s_avg_e + Val(Mid(Rec(krun), 74, 10)) : n_fore = n_fore + 1
                    Else
                        ' Back-sight values are summed apart from forward ones: mean_elev
                        ' subtracts their sum, and f_plus_b adds their mean to the forward mean.
                        s_avg_rod_k3 = s_avg_rod_k3 + Val(Mid(Rec(krun), 74, 10)) : n_back = n_back + 1
                    End If
                End If
            Next krun
            '5. When there is only one back or forward sight, the second sight, forward or back, remains zero;
            'therefore, the sums average associated with the one forward or back sight yields a mean_elev EQUIVALENT to ts mean_elev.
            n_sights = n_fore + n_back
            If n_sights > 0 Then
                ' Example: forward values 0.500 and 0.502 and one back value -0.497 give mean_elev
                ' = (1.002 + 0.497) / 3 ≈ 0.4997 and f_plus_b = (0.501 - 0.497) * -1000 = -4.
                mean_elev = (s_avg_e - s_avg_rod_k3) / n_sights
            End If
            ' With no forward or no back sight there is nothing to pair, so f_plus_b is zero.
            If n_fore = 0 Or n_back = 0 Then
                f_plus_b = 0.0
            Else
                f_plus_b = (s_avg_e / n_fore + s_avg_rod_k3 / n_back) * -1000
            End If
            If n_sights <= 2 Then
                'Define dim_var_L_3
                If Min_dist <= 0.1 Then
                    ' Distances of 0.1 or less use the fixed table value. Longer ones scale TLR by
                    ' the square root of the distance, so TLR 0.004 at distance 0.25 gives 0.002.
                    Dim_Var_k_smed_3 = Dim_Var_k_zhat(krun_order, krun_class)
                Else
                    Dim_Var_k_smed_3 = TLR(krun_order, krun_class) * Sqrt(Min_dist)
                End If
                'Define separation "as less than dim_var_L"
                If n_fore <> 0 And n_back <> 0 Then
                    ' With one forward and one back sight, their sum is compared with the limit.
                    ' If it is exceeded, every record is flagged R and f_plus_b is cleared.
                    If Abs(s_avg_e + s_avg_rod_k3) > Dim_Var_k_smed_3 Then    'Then the 2 sights are separated: one is NOT mutually backsighted to the other.
                        For krun = 2 To intNumRecs
                            'Mark both sights as not mutually backsighted.
                            Mid(Rec(krun), 85, 1) = "R"
                        Next krun
                        f_plus_b = 0
                    End If
                End If
                loop_2 = True
            Else
                'Define C_Vert
                C_Vert_k = TLR(krun_order, krun_class) * 1000
                ' C_Vert_k scales TLR by 1000 and is divided by 1.96 times the square root of 2 to
                ' give z_hat_chain.
                z_hat_chain = C_Vert_k / (1.96 * Sqrt(2.0))
                'Calculate t term of the t-value needed to obtain for the upper vertical limit
                t_level = (1 - Pow(0.95, (1 / n_sights))) / 2
                t_student = Sqrt(Log(1 / Pow(t_level, 2)))
                ' A rational approximation turns that tail probability into a normal quantile. For
                ' n = 3, t_student is about 3.089 and Tdist_k3 about 2.39.
                Tdist_k3 = t_student - (2.515517 + 0.802853 * t_student + 0.010328 * Pow(t_student, 2)) / _
                        (1 + 1.432788 * t_student + 0.189269 * Pow(t_student, 2) + 0.001308 * Pow(t_student, 3))
                'Define dim_var_L_3 at 0.1 miles
                Dim_Var_k_smed_3 = Tdist_k3 * Sqrt((n_sights - 1) / n_sights) * z_hat_chain * 0.001  'for 3 or more sights
                ' Distances under 0.1 are treated as 0.1, so the limit is never scaled below the
                ' square root of 0.1.
                If Min_dist < 0.1 Then
                    Dim_Var_k_smed_3 = Dim_Var_k_smed_3 * Sqrt(0.1)
                Else
                    Dim_Var_k_smed_3 = Dim_Var_k_smed_3 * Sqrt(Min_dist)
                End If
            End If
            ' Searches the unflagged records for the largest absolute residual: a back value plus
            ' mean_elev, or a forward value minus mean_elev.
            krun_max = 0
            For krun = 2 To intNumRecs
                'Find the maximum b or min f elevation since one sight is 0
                If Mid(Rec(krun), 85, 1) <> "R" Then
                    k3 = krun      'there is always at least 2 sights.
                    ' The first unflagged record seeds krun_max and max_limit, and each later
                    ' record is compared against the current maximum.
                    If krun_max = 0 Then
                        krun_max = k3
                        If Mid(Rec(k3), 59, 1) = "B" Then max_limit = Val(Mid(Rec(k3), 74, 10)) + mean_elev Else max_limit = Val(Mid(Rec(k3), 74, 10)) - mean_elev
                    Else
                        If Mid(Rec(k3), 59, 1) = "B" Then
                            f_b_limit = Val(Mid(Rec(k3), 74, 10)) + mean_elev
                        Else
                            f_b_limit = Val(Mid(Rec(k3), 74, 10)) - mean_elev
                        End If
                        If Mid(Rec(krun_max), 59, 1) = "B" Then
                            max_limit = Val(Mid(Rec(krun_max), 74, 10)) + mean_elev
                        Else
                            max_limit = Val(Mid(Rec(krun_max), 74, 10)) - mean_elev
                        End If
                        ' Ties keep the earlier record, because only a strictly larger residual
                        ' replaces it.
                        If Abs(f_b_limit) > Abs(max_limit) Then krun_max = k3 : max_limit = f_b_limit
                    End If
                End If
            Next krun
            'SPECIAL case of only 2 sights
            If Abs(max_limit) > Dim_Var_k_smed_3 And krun_max <> 0 Then
                ' Rebuilding the string puts R in column 85, so the next pass recomputes the means
                ' without this record.
                Rec(krun_max) = Strings.Left(Rec(krun_max), 84) & "R" & Mid(Rec(krun_max), 86)
                ' The loop repeats after a flag unless the record is empty from column 13 on.
                If Mid(Rec(krun_max), 13) = "" Then
                    loop_2 = True
                Else
                    loop_2 = False
                End If
            Else
                loop_2 = True
            End If
        Loop

    End Sub
    ''' <summary>
    ''' Renumbers inst.dat under SupportFilePath; the confirmation appears only when Renumber set
    ''' mRenumberOk.
    ''' </summary>
    Public Sub RenumInstDat_Click(ByVal Sender As System.Object, _
            ByVal e As System.EventArgs) Handles mnuRenumInstDat.Click
        Dim strFileName As String = SupportFilePath & "inst.dat"
        Renumber(strFileName)
        If mRenumberOk Then MsgBox("INST.DAT Renumbered!", MsgBoxStyle.OkOnly, My.Application.Info.Title)
    End Sub
    ''' <summary>
    ''' Same as the inst.dat handler, for rods.dat.
    ''' </summary>
    Public Sub RenumRodsDat_Click(ByVal Sender As System.Object, _
            ByVal e As System.EventArgs) Handles mnuRenumRodsDat.Click
        Dim strFileName As String = SupportFilePath & "rods.dat"
        Renumber(strFileName)
        If mRenumberOk Then MsgBox("RODS.DAT Renumbered!", MsgBoxStyle.OkOnly, My.Application.Info.Title)
    End Sub
    ''' <summary>
    ''' Problems are returned through ErrMsg: FTA failures leave it non-empty, and a Defaults.txt
    ''' still missing after the dialog appends that file name.
    ''' </summary>
    Public Sub CheckLoadFiles(ByRef ErrMsg As String)
        Dim strFileType As String = ""     'the line-ending type that FTA reads
        Dim cPos As Short
        Dim cLabel As String = "" 'label
        Dim ccValue As String = ""
        Dim e12 As Double
        Dim k As Short
        Dim raw_stream(0) As String
        ' If Melvolio.ini is missing, the defaults dialog is opened before the files are
        ' read.
        If Not My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\Melvolio.ini") Then
            ' PerformClick runs the defaults menu handler before the file is read, so the dialog
            ' can create it first.
            mnuChgProgDefaults.PerformClick()
        End If
        ' Melvolio.ini must be read first, because it sets SupportFilePath, where Defaults.txt is
        ' then looked for.
        Call FTA(My.Application.Info.DirectoryPath & "\Melvolio.ini", raw_stream, strFileType, ErrMsg, False)
        If ErrMsg <> "" Then Exit Sub
        For k = LBound(raw_stream) To UBound(raw_stream)
            ' Labels keep their '=' and so match the Case strings. A line without '=' gives cPos
            ' 0, an empty label and no match.
            cPos = InStr(1, raw_stream(k), "=")
            cLabel = UCase(Strings.Left(raw_stream(k), cPos))
            ' Values are upper-cased as well, and this includes the path values.
            ccValue = UCase(Mid(raw_stream(k), cPos + 1))
            Select Case cLabel
                Case "BASE FTP="
                    BaseFtp = ccValue
                Case "BASE URL="
                    BaseUrl = ccValue
                Case "SUPPORT FILE PATH="
                    SupportFilePath = ccValue
                    ' A blank support path, or one without inst.dat, is replaced by the application folder.
                    If SupportFilePath = "" Or Not My.Computer.FileSystem.FileExists(SupportFilePath & "inst.dat") Then
                        SupportFilePath = My.Application.Info.DirectoryPath & "\"
                    End If

                Case "HELP FILE="
                    If My.Computer.FileSystem.FileExists(ccValue) Then
                        HelpFilePath = ccValue
                    End If
            End Select
        Next k
        ' A missing Defaults.txt opens the defaults dialog, which writes it under SupportFilePath.
        If Not My.Computer.FileSystem.FileExists(SupportFilePath & "Defaults.txt") Then mnuChgProgDefaults.PerformClick()
        If Not My.Computer.FileSystem.FileExists(SupportFilePath & "Defaults.txt") Then
            ErrMsg = ErrMsg & "Defaults.txt" & vbCrLf
        Else
            ' FTA reuses raw_stream, so the Melvolio.ini lines are replaced by those of
            ' Defaults.txt.
            Call FTA(SupportFilePath & "Defaults.txt", raw_stream, strFileType, ErrMsg, False)
            For k = LBound(raw_stream) To UBound(raw_stream)
                cPos = InStr(1, raw_stream(k), "=")
                cLabel = UCase(Strings.Left(raw_stream(k), cPos))
                ccValue = UCase(Mid(raw_stream(k), cPos + 1))
                Select Case cLabel
                    Case "ELLIPSOID A="
                        dbla = Val(ccValue)
                    Case "ELLIPSOID E2="
                        e2 = Val(ccValue)
                    Case "SPC ZONE1="
                        gblZone1 = ccValue
                    Case "SPC ZONE2="
                        gblZone2 = ccValue
                    Case "SPC ZONE3="
                        gblZone3 = ccValue
                    Case "SPC ZONE4="
                        gblZone4 = ccValue
                    Case "SPC ZONE5="
                        gblZone5 = ccValue
                    Case "COUNTRY="
                        gblCountry = ccValue
                    Case "STATE="
                        gblState = ccValue
                    Case "GROUP="
                        gblGroup = ccValue
                    Case "AGENCY="
                        gblAgency = ccValue
                    Case "COP="
                        gblCOP = ccValue
                    Case "UNITS="
                        gblUnits = ccValue
                    Case "HEMI1="
                        gblHemi1 = ccValue
                    Case "HEMI2="
                        gblHemi2 = ccValue
                    Case "NEWMARKCAT="
                        gblMkCat = ccValue
                    Case "NEWMARKTYPE="
                        gblMkType = ccValue
                    Case "NEWMARKMAGCODE="
                        gblMkMagCode = ccValue
                    Case "NEWMARKSETCODE="
                        gblMkSetCode = ccValue
                    Case "NEWMARKSTABILITY="
                        gblMkStab = ccValue
                End Select
            Next k
            ' ep2 works out to e2 / (1 - e2), the second eccentricity squared derived from the
            ' squared first eccentricity e2.
            e12 = Sqrt(e2)
            ep2 = Pow((e12 / Sqrt(1.0 - e2)), 2.0)
        End If
    End Sub
    ''' <summary>
    ''' Renumbers each record of the file in steps of 10 and writes it back in the same line-ending
    ''' format. Success is reported through mRenumberOk.
    ''' </summary>
    Private Sub Renumber(ByRef strFileName As String)
        Dim ErrMsg As String = ""
        Dim strFileType As String = ""     'the line-ending type that FTA reads
        Dim stNum As String = "" 'state number
        Dim lNum As Integer
        Dim i As Integer
        Dim raw_stream(0) As String
        Dim lastLine As Integer
        mRenumberOk = False
        ' Runtime errors and FTA or ATF errors all end in the same message and log block.
        On Error GoTo Err_Renumber
        Call FTA(strFileName, raw_stream, strFileType, ErrMsg, False)
        If ErrMsg <> "" Then GoTo Err_Renumber
        lNum = 0
        For i = LBound(raw_stream) To UBound(raw_stream)
            ' Only records (a "*" in column 7) are numbered; the header line of inst.dat and
            ' rods.dat is left as it is.
            If Trim(raw_stream(i)) <> "" And Mid(raw_stream(i), 7, 1) = "*" Then

                If stNum = "" Then
                    ' The two-character state field of the first record becomes the reference for
                    ' the closing check.
                    stNum = Mid(raw_stream(i), 8, 2)
                End If
                lNum = lNum + 10
                ' The first six columns are replaced with the new number, so the third record
                ' becomes 000030; column 7 onward is kept.
                raw_stream(i) = Format(lNum, "000000") & Mid(raw_stream(i), 7)
                lastLine = i
            End If
        Next i
        ' If the last record's state field differs from the first one's, a closing record numbered
        ' 10 past the last is appended. The ReDim also drops any lines that followed the last
        ' record.
        If Mid(raw_stream(lastLine), 8, 2) <> stNum Then
            ReDim Preserve raw_stream(lastLine + 1)
            raw_stream(lastLine + 1) = Format(lNum + 10, "000000") & "*" & stNum & "*"
        End If
        ' ATF is given the line-ending type FTA reported, so the file keeps its format.
        Call ATF(strFileName, raw_stream, strFileType, ErrMsg, 0)
        ' The success path leaves before the error block.
        If ErrMsg = "" Then mRenumberOk = True : Exit Sub
Err_Renumber:
        MsgBox(Err().Description & vbCrLf & ErrMsg, MsgBoxStyle.OkOnly, "Renumber")
        Call SaveErrorInfo(Err().Description, ErrMsg, Name, "Renumber")

    End Sub
    ''' <summary>
    ''' Each edit line with a point number in columns 93-97 gets its own 1-based line position
    ''' there. Level-editor lines starting with such a number are then remapped through the same
    ''' old-to-new table.
    ''' </summary>
    Public Sub RenumLines()
        'Purpose of this routine is change the line numbers for Instrument, references and rods
        Dim line() As Integer
        On Error GoTo Err_RenumberLines
        Dim lines() As String = Split(frmEdit.txtEdit.Text, vbLf)
        ' line maps an old point number to a new line number. It starts with one slot per edit
        ' line and grows when a larger number appears.
        ReDim Preserve line(UBound(lines) + 1)
        Dim i As Integer
        For i = LBound(lines) To UBound(lines)
            If Val(Mid(lines(i), 93, 5)) > 0 Then
                Dim lineNum As Integer = i + 1
                Dim pntNum As Integer = Val(Mid(lines(i), 93, 5))
                If pntNum > UBound(line) Then ReDim Preserve line(pntNum)
                line(pntNum) = lineNum
                ' For example, a record holding 40 on the fifth line becomes 5, and line(40) = 5.
                lines(i) = Strings.Left(lines(i), 92) & Fmt(lineNum, "####0") & Mid(lines(i), 98)
            End If
        Next i
        frmEdit.txtEdit.Text = Join(lines, vbLf)
        'do it again for frmlvlEditor
        Dim lvlLines() As String = Split(frmlvlEditor.txtViewError.Text, vbLf)
        For i = LBound(lvlLines) To UBound(lvlLines)
            If Val(Strings.Left(lvlLines(i), 5)) > 0 Then
                Dim pntNum As Integer = Val(Strings.Left(lvlLines(i), 5))
                ' Numbers beyond the map are left unchanged. Numbers inside it that never appeared
                ' in the edit text map to 0.
                If UBound(line) >= pntNum Then
                    Dim lineNum As Integer = line(pntNum)
                    lvlLines(i) = Fmt(lineNum, "####0") & Mid(lvlLines(i), 6)
                End If
            End If
        Next i
        frmlvlEditor.txtViewError.Text = Join(lvlLines, vbLf)
        Exit Sub
Err_RenumberLines:
        ' Any runtime error stops the remap part way. The error is shown and logged, and text
        ' already joined back keeps its new numbers.
        MsgBox(Err().Description, MsgBoxStyle.Critical, "Renumber Lines")
        Call SaveErrorInfo(Err().Description, "", Name, "RenumberLines")

    End Sub
End Class
