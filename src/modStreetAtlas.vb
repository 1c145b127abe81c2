' Writes one comma-separated record per survey point to an already open file number, with a symbol
' name chosen from the horizontal order, the vertical order, the condition code and the marker
' type. A first Select picks a symbol by horizontal order. A second pass may replace it with a
' Three Dee symbol when neither order is ".". The record is written only when at least one order
' is non-empty.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports Newtonsoft.Json
Imports Microsoft.VisualBasic.VBMath 'RND

Module modStreetAtlas


    Public Sub SAPlacePoint(ByRef FileNum As Short, ByRef strPID As String, ByRef strDesig As _
                            String, ByRef strHOrder As String, ByRef strVOrder As String, _
                            ByRef strLat As String, _
                           ByRef strLon As String, ByRef strHemi1 As String, ByRef strHemi2 As String, ByRef strCond As String, _
                           ByRef strMkType As String, ByRef blnIncPid As Boolean)


        Dim strSymbol As String = ""

        ' Condition X gives Red Circle for most horizontal orders. For order 5, condition Z does
        ' the same, and so does a marker type of exactly "W " (with the trailing space) under
        ' conditions S, G, P or blank.
        Select Case strHOrder
            Case "S"
                strSymbol = "Pink Star"
            Case "A", "B", "0"
                If strCond = "X" Then
                    strSymbol = "Red Circle"
                Else
                    strSymbol = "Pink Triangle"
                End If
            Case "1"
                If strCond = "X" Then
                    strSymbol = "Red Circle"
                Else
                    strSymbol = "Blue Triangle"
                End If
            Case "2"
                If strCond = "X" Then
                    strSymbol = "Red Circle"
                Else
                    strSymbol = "Red Triangle"
                End If
            Case "3"
                If strCond = "X" Then
                    strSymbol = "Red Circle"
                Else
                    strSymbol = "Yellow Triangle"
                End If
            Case "5"
                Select Case strCond
                    Case "S", "G", "P", " ", ""
                        If strMkType = "W " Then
                            strSymbol = "Red Circle"
                        Else
                            strSymbol = "Green Circle"
                        End If
                    Case "N"
                        strSymbol = "Yellow Circle"
                    Case "X", "Z"
                        strSymbol = "Red Circle"
                    Case Else
                        strSymbol = "Orange Circle"
                End Select
            Case 6
                strSymbol = "Orange Triangle"
            Case 7
                strSymbol = "Brown Octagon"
            ' Orders 4 and blank fall back to the vertical order. A vertical order not listed here
            ' leaves strSymbol empty.
            Case "4", "", ".", " "
                If strCond = "X" Then
                    strSymbol = "Red Circle"
                Else
                    Select Case strVOrder
                        Case "1"
                            strSymbol = "Blue Square"
                        Case "2"
                            strSymbol = "Red Square"
                        Case "3", "p"
                            strSymbol = "Yellow Square"
                        Case "h"
                            strSymbol = "Pink Square"
                        Case " "
                            strSymbol = "Black Square"
                        Case "."
                            strSymbol = "Yellow Triangle"
                    End Select
                End If
        End Select

        ' Overrides the first result whenever neither order is ".". For example, horizontal 2,
        ' vertical 1 and a blank condition first give Red Triangle and then Three Dee Blue. Other
        ' vertical orders keep the first result, and horizontal 6 then ends as Three Dee Orange
        ' even with condition X.
        If strHOrder <> "." And strVOrder <> "." Then
            If strCond = "X" Then
                strSymbol = "Red Circle"
            Else
                Select Case strVOrder
                    Case "1"
                        strSymbol = "Three Dee Blue"
                    Case "2"
                        strSymbol = "Three Dee Red"
                    Case "3"
                        strSymbol = "Three Dee Yellow"
                End Select
            End If

            If strHOrder = "6" Then
                strSymbol = "Three Dee Orange"
            End If
        End If

        If strHOrder <> "" Or strVOrder <> "" Then
            ' Print writes without ending the line, so these pieces build one record that
            ' PrintLine closes. Latitude is read as 2 degree digits, 2 minute digits and up to 8
            ' characters of seconds, so "N" and "391234.56789" give "N39 12 34.56789". Longitude
            ' uses 3 degree digits.
            Print(FileNum, strHemi1 & Left(strLat, 2) & " " & Mid(strLat, 3, 2))
            Print(FileNum, " " & Mid(strLat, 5, 8) & "," & strHemi2 & Left(strLon, 3))
            Print(FileNum, " " & Mid(strLon, 4, 2) & " " & Mid(strLon, 6, 8) & "," & Trim(strDesig))
            If blnIncPid = True Then
                Print(FileNum, " (" & strPID & ")")
            End If
            PrintLine(FileNum, "," & strSymbol)
        End If


    End Sub

End Module
