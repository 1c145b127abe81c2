' Converts two-letter state and territory abbreviations into numeric codes, and builds a list of
' distinct state and county pairs from the records of the random-access file named by DesFile.
' GetStateCountyList reads each record after the first into the module-level Desc structure,
' overwriting it, so Desc holds the last record read once the method returns. Callers should test
' ErrMsg to learn whether the list was built.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileSystem
Imports System.Data.OleDb
Imports System.Math

Partial Module modWriteDesc

    ''' <summary>
    ''' Returns the number paired with the abbreviation by matching it against the listed codes; any
    ''' value not listed returns 0, so callers can treat 0 as an unknown abbreviation.
    ''' </summary>
    Function StateFips(ByRef State As String) As Short

        Select Case State
            Case "AA"
                StateFips = 68
            Case "AK"
                StateFips = 2
            Case "AL"
                StateFips = 1
            Case "AR"
                StateFips = 5
            Case "AS"
                StateFips = 60
            Case "AZ"
                StateFips = 4
            Case "CA"
                StateFips = 6
            Case "CO"
                StateFips = 8
            Case "CQ"
                StateFips = 69
            Case "CT"
                StateFips = 9
            Case "DC"
                StateFips = 11
            Case "DE"
                StateFips = 10
            Case "FL"
                StateFips = 12
            Case "FM"
                StateFips = 64
            Case "GA"
                StateFips = 13
            Case "GU"
                StateFips = 66
            Case "HI"
                StateFips = 15
            Case "IA"
                StateFips = 19
            Case "ID"
                StateFips = 16
            Case "IL"
                StateFips = 17
            Case "IN"
                StateFips = 18
            Case "JQ"
                StateFips = 67
            Case "KS"
                StateFips = 20
            Case "KY"
                StateFips = 21
            Case "LA"
                StateFips = 22
            Case "MA"
                StateFips = 25
            Case "MD"
                StateFips = 24
            Case "ME"
                StateFips = 23
            Case "MI"
                StateFips = 26
            Case "MN"
                StateFips = 27
            Case "MO"
                StateFips = 29
            Case "MQ"
                StateFips = 71
            Case "MS"
                StateFips = 28
            Case "MT"
                StateFips = 30
            Case "NC"
                StateFips = 37
            Case "ND"
                StateFips = 38
            Case "NE"
                StateFips = 31
            Case "NH"
                StateFips = 33
            Case "NJ"
                StateFips = 34
            Case "NM"
                StateFips = 35
            Case "NV"
                StateFips = 32
            Case "NY"
                StateFips = 36
            Case "OH"
                StateFips = 39
            Case "OR"
                StateFips = 41
            Case "PA"
                StateFips = 42
            Case "PR"
                StateFips = 72
            Case "RI"
                StateFips = 44
            Case "SC"
                StateFips = 45
            Case "SD"
                StateFips = 46
            Case "TN"
                StateFips = 47
            Case "TX"
                StateFips = 48
            Case "UT"
                StateFips = 49
            Case "VA"
                StateFips = 51
            Case "VQ"
                StateFips = 78
            Case "VT"
                StateFips = 50
            Case "WA"
                StateFips = 53
            Case "WI"
                StateFips = 55
            Case "WQ"
                StateFips = 79
            Case "WV"
                StateFips = 54
            Case "WY"
                StateFips = 56
            Case Else
                StateFips = 0
        End Select

    End Function

    ''' <summary>
    ''' Fills arrStCo with "State County" strings, one per record from the second onward, then
    ''' passes the array through the duplicate and blank removal step; ErrMsg is empty only when
    ''' every step succeeds.
    ''' </summary>
    Sub GetStateCountyList(ByRef arrStCo() As String, ByRef ErrMsg As String)

        Dim rec As Integer
        Dim FileIn As Short
        Dim FileNumOut As Short = 0
        Dim NumRecs As Integer
        Dim RecLen As Integer

        ' Starts from a single empty element so entries from an earlier call are discarded, and
        ' this is what the caller sees when no records are read.
        ReDim arrStCo(0)

        ' The record length is the size of Desc, so the file's layout must match that structure;
        ' for example, a 1000-byte file with 100-byte records gives NumRecs = 10, and records 2
        ' through 10 are read.
        RecLen = Len(Desc)
        NumRecs = CInt(FileLen(DesFile) / RecLen)
        ' Record 1 is never read, so a file holding one record or less is reported as having no
        ' state or county.
        If NumRecs > 1 Then
            FileIn = CShort(FreeFile())
            FileOpen(FileIn, DesFile, OpenMode.Random, OpenAccess.Default, OpenShare.Shared, RecLen)
            For rec = 2 To NumRecs
                FileGet(FileIn, Desc, rec)
                ' Grows the array by one slot per record while keeping the entries already stored.
                ReDim Preserve arrStCo(FileNumOut)
                arrStCo(FileNumOut) = Desc.State + " " + Desc.County
                FileNumOut = CShort(FileNumOut + 1)
            Next
            ' The file is closed before the array is processed, so it is not held open during that
            ' step.
            FileClose(FileIn)
        Else
            ErrMsg = "No state or county found!"
            Exit Sub
        End If

        ' ErrMsg is cleared only when this step reports success, so any message the caller passed
        ' in is replaced on every path that reaches here.
        If Not RemDupsAndBlanksInArray(arrStCo, True, False) Then
            ErrMsg = "Unable to remove duplicates and blanks in array!"
        Else
            ErrMsg = ""
        End If

    End Sub


End Module
