' Rewrites a raw file as a text file of fixed-width field slices. Unix line endings are converted
' first, then each line is read in order and classified by its three-character prefix. Fields
' start at 24-character steps from column 17, are 16 characters wide, and are written back to
' back, with a line end after the last one. ErrMsg is set before each risky step so the handler
' can report which step failed.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.IO
Partial Module modTransLate


    Public Sub GSI16ToLvl(ByRef RawInFile As String, ByRef RawOutFile As String, ByRef ErrMsg As String)

        Dim RawFileHANDLE As Short
        Dim TempFileHANDLE As Short
        Dim Rec As String = ""


        ' This runs before On Error is set, and ErrMsg is cleared afterwards, so any message from
        ' UnixToDOS is discarded.
        If FType(RawInFile) = "TEXT - UNIX" Then
            UnixToDOS(RawInFile, ErrMsg)
        End If

        ErrMsg = ""
        On Error GoTo ErrHandler

        ErrMsg = ""

        RawFileHANDLE = FreeFile()
        ErrMsg = "Unable to open raw Leica file!"
        FileOpen(RawFileHANDLE, RawInFile, OpenMode.Input)

        TempFileHANDLE = FreeFile()
        ErrMsg = "Unable to open temporary file" & vbCrLf &
                        "in Melvolio directory"
        FileOpen(TempFileHANDLE, RawOutFile, OpenMode.Output)
        ErrMsg = ""

        Do Until EOF(RawFileHANDLE)
            Rec = LineInput(RawFileHANDLE)

            If VB.Left(Rec, 3) = "*11" Then

                ' When columns 26-27 read 83, only the second word and the rest of the line follow
                ' the columns 2-8 slice. Non-numeric text here raises an error that ErrHandler
                ' catches.
                If CDbl(Mid(Rec, 26, 2)) = 83 Then
                    Print(TempFileHANDLE, Mid(Rec, 2, 7))
                    Print(TempFileHANDLE, Mid(Rec, 17, 16))
                    PrintLine(TempFileHANDLE, Mid(Rec, 41))

                Else

                    Print(TempFileHANDLE, Mid(Rec, 2, 7))
                    Print(TempFileHANDLE, Mid(Rec, 17, 16))
                    Print(TempFileHANDLE, Mid(Rec, 41, 16))
                    Print(TempFileHANDLE, Mid(Rec, 65, 16))
                    Print(TempFileHANDLE, Mid(Rec, 89, 16))
                    PrintLine(TempFileHANDLE, Mid(Rec, 113))
                End If

            ElseIf VB.Left(Rec, 3) = "*41" Then

                ' A record whose first data word matches this exact pattern is copied whole from
                ' column 17 instead of being sliced.
                If Mid(Rec, 9, 16) = "00000000?......1" Then
                    PrintLine(TempFileHANDLE, Mid(Rec, 2, 7) & Mid(Rec, 17))
                Else
                    Print(TempFileHANDLE, Mid(Rec, 2, 7))
                    Print(TempFileHANDLE, Mid(Rec, 17, 16))
                    Print(TempFileHANDLE, Mid(Rec, 41, 16))
                    Print(TempFileHANDLE, Mid(Rec, 65, 16))
                    Print(TempFileHANDLE, Mid(Rec, 89, 16))
                    Print(TempFileHANDLE, Mid(Rec, 113, 16))
                    Print(TempFileHANDLE, Mid(Rec, 137, 16))
                    Print(TempFileHANDLE, Mid(Rec, 161, 16))
                    Print(TempFileHANDLE, Mid(Rec, 185, 16))
                    PrintLine(TempFileHANDLE, Mid(Rec, 209))
                End If

            Else
                ' Output already written stays in RawOutFile.
                ErrMsg = "Invalid record type encountered!"
                FileClose(RawFileHANDLE, TempFileHANDLE)
                Exit Sub
            End If
        Loop

        FileClose(RawFileHANDLE, TempFileHANDLE)

        ErrMsg = ""
        Exit Sub

ErrHandler:
        ' With no arguments, FileClose closes every file opened through FileOpen, not only these
        ' two.
        FileClose() ' Close all files.
        If ErrMsg = "" Then ErrMsg = Err.Description
        Call SaveErrorInfo(Err.Description, ErrMsg, "modTransLate", "GSI16ToLvl")

    End Sub


End Module
