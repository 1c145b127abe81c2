' Fills in the CORS ID field of records in a random-access design file. It first collects the
' file's point IDs and fetches their data rows. It then walks the records, filling a blank state
' from the matching row. Each new state's CORS list is requested once from the web service, and
' the ID found is written back into the same record. Failures set ErrMsg.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.Odbc
Partial Module modWriteDesc
	
	' 3.4 File Header Record
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Get the CORS IDs from an input design file and add them to the output
    ' 16 bytes starting at byte 72 (null terminated)(former rtf187-first 16 bytes)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub GetCORSIDs(ByRef DesFName As String, ByVal intTimeOut As Integer, ByRef ErrMsg As String)
        Dim Pids(), Fields(), Pidfields(), PidList() As String
        Dim id As Integer
        Dim FN As Short
        Dim ss, st, strCorsIDs, PidStr As String
        Dim url As String

        ss = ""
        strCorsIDs = ""
        PidStr = ""
        url = ""
        st = ""
        ReDim Pids(0)
        ReDim Pidfields(0)
        ReDim PidList(0)

        On Error GoTo ErrHandler
        Dim i As Short
        Dim TotalRecords As Integer
        Dim j As Integer
        Dim RecordSize As Integer

        Dim TempDesc(0) As Object
        RecordSize = Len(Desc)
        TotalRecords = FileLen(DesFName) / RecordSize
        FN = FreeFile

        GetAllPids(DesFName, PidList, Pidfields, PidStr, ErrMsg, False)
        If ErrMsg <> "" Then Exit Sub
        GetIDBDataForAllJson(Pidfields, Pids, intTimeOut, ErrMsg, False)
        If ErrMsg <> "" Then Exit Sub
        FileOpen(FN, DesFName, OpenMode.Random, , , RecordSize)

        ' Record 1 is never read or rewritten; only records 2 onward are processed.
        For j = 2 To TotalRecords
            FileGet(FN, Desc, j)

            If Trim(Desc.Pid) <> "" Then
                If Trim(Desc.State) = "" Then

                    For i = LBound(Pids) To UBound(Pids)

                        ' This is a substring match, so the first row containing the Pid text is
                        ' used.
                        If InStr(1, Pids(i), Desc.Pid) > 0 Then

                            Fields = Split(Pids(i), "|")
                            Desc.State = Fields(7)
                            Exit For
                        End If
                    Next i
                End If
                ' ss records states already requested, so each state's list is fetched once. An
                ' empty state gives InStr 1, so it is never requested.
                If InStr(1, ss, Desc.State) = 0 Then
                    ss = ss & " " & Desc.State
                    url = BaseUrl & "/retrieveMarkData/corspid?st=" & Desc.State
                    Call GetIntData(url, st, intTimeOut, 3, ErrMsg)
                    If ErrMsg = "" Then
                        strCorsIDs = strCorsIDs & st
                    End If
                End If
                id = InStr(1, strCorsIDs, Desc.Pid)
                If id > 0 Then
                    ' The ID is the 4 characters starting 15 past the Pid match; a match at 30
                    ' gives characters 45–48.
                    Desc.CORSID = Mid(strCorsIDs, id + 15, 4)
                End If


                FilePut(FN, Desc, j)
            End If 'end of pid isdefined

        Next j
        FileClose(FN)
        Exit Sub
ErrHandler:
        ErrMsg = Err.Description
        ' Without arguments, FileClose closes every open file.
        FileClose()
        Exit Sub
    End Sub
	
End Module
