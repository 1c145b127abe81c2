' Sends a text file or a string to frmMain.PrintDoc as an array of lines. PrintFile takes the
' array that FTA fills, wraps entries over 140 characters at spaces, then joins and splits on LF
' so each piece becomes its own entry. PrintString only drops CR characters and splits on LF.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.IO

Module modPrintUtil

    Public Sub PrintFile(ByVal strFileName As String)

        Dim intctr, intspace As Integer
        Dim strItem As String
        Dim strLeft As String
        Dim strOut As String
        Dim arrItems As String()
        Dim ErrMsg As String

        ErrMsg = ""
        strItem = ""
        ReDim arrItems(0)

        If File.Exists(strFileName) = True Then
            ' An existing but empty file ends the call silently, unlike a missing file.
            If FileLen(strFileName) <= 0 Then
                Exit Sub
            End If
        Else
            MsgBox("File " & strFileName & " not found!")
            Exit Sub
        End If

        Call FTA(strFileName, arrItems, strItem, ErrMsg, False)

        For intctr = LBound(arrItems) To UBound(arrItems)
            If Len(arrItems(intctr)) > 140 And InStr(arrItems(intctr), " ") > 0 Then
                strItem = arrItems(intctr)
                strOut = ""
                Do Until Len(strItem) <= 140
                    ' Breaks at the last space within the first 140 characters and drops that
                    ' space. For example, a 300-character line with that space at 130 yields 129
                    ' characters, an LF, and then the rest from 131 on, which loops again. If
                    ' there is no space there, the loop stops and the remainder stays longer than
                    ' 140.
                    intspace = InStrRev(strItem, " ", 140)
                    If intspace < 1 Then Exit Do
                    strLeft = Left(strItem, intspace - 1)
                    strOut = strOut & strLeft & vbLf
                    strItem = Mid(strItem, intspace + 1)
                Loop
                arrItems(intctr) = strOut & strItem
            End If
        Next intctr

        ' Splitting again turns the LF marks added above into separate entries.
        strItem = Join(arrItems, vbLf)
        arrItems = Strings.Split(strItem, vbLf)

        If ErrMsg = "" Then
            frmMain.PrintDoc(arrItems)
            If ErrMsg <> "" Then
                MsgBox(ErrMsg)
            End If
        Else
            MsgBox(ErrMsg)
            Exit Sub
        End If

    End Sub

    Public Sub PrintString(strTextToPrint As String)

        Dim strLines() As String


        strTextToPrint = Strings.Replace(strTextToPrint, Chr(13), "")
        strLines = Strings.Split(strTextToPrint, Chr(10))

        frmMain.PrintDoc(strLines)

    End Sub

End Module
