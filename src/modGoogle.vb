' Finds the latitude/longitude box that encloses a set of fixed-width point records; the other
' module-level variables hold settings shared with other parts of the program.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Management
Module modGoogle
    Public gblLatShift As String
    Public gblLonShift As String
    Public blnAutoPlot As Boolean
    Public blnPlotLegend As Boolean
    Public blnPlotGPXDesig As Boolean

    ''' <summary>
    ''' Bounds come back through the ByRef arguments. Records with longitude zero or less are
    ''' skipped, and a latitude of exactly zero never changes the latitude bounds.
    ''' </summary>
    Public Sub GetLatLonPar(ByRef arrPidList() As String, ByRef MinLat As Double, ByRef MaxLat As Double, ByRef MinLon As Double, ByRef MaxLon As Double)
        'Purpose: Determine parameters for area that encompasses array of PIDs
        MinLat = 90
        ' These starting values are sentinels that any accepted value replaces, so if no record is
        ' accepted the caller gets 90/0/360/0.
        MaxLat = 0
        MinLon = 360
        MaxLon = 0

        Dim lat, lon As Double
        Dim i As Integer

        For i = LBound(arrPidList) To UBound(arrPidList)
            ' Latitude is read from columns 43-54, with its hemisphere letter in column 42.
            ' Longitude, from columns 57-69, is never given a sign.
            lat = modCalcs.DMSToDeg(Trim(Mid(arrPidList(i), 43, 12)))
            If Mid(arrPidList(i), 42, 1) = "S" Then
                lat = -lat
            End If
            lon = modCalcs.DMSToDeg(Trim(Mid(arrPidList(i), 57, 13)))
            ' The warnings only inform the user; the value is still used.
            If lat > 90 Then
                MsgBox("Lat > 90")
            End If
            If lat < -90 Then
                MsgBox("Lat < -90")
            End If
            If lon > 360 Then
                MsgBox("Lon > 360")
            End If
            If lon < 0 Then
                MsgBox("Lon < 0")
            End If
            If lon > 0 Then
                If lon < MinLon Then
                    MinLon = lon
                End If
                If lon > MaxLon Then
                    MaxLon = lon
                End If
                If lat > 0 Then
                    If lat < MinLat Then
                        MinLat = lat
                    End If
                    If lat > MaxLat Then
                        MaxLat = lat
                    End If
                ElseIf lat < 0 Then
                    ' With only southern points MaxLat would stay 0, so it drops to -90 first. For
                    ' example, latitudes -10 and then -20 give MinLat -20 and MaxLat -10.
                    If MaxLat = 0 Then
                        MaxLat = -90
                    End If
                    If lat < MinLat Then
                        MinLat = lat
                    End If
                    If lat > MaxLat Then
                        MaxLat = lat
                    End If
                End If
            End If
        Next i

    End Sub

End Module
