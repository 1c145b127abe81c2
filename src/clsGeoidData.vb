Option Strict Off
Option Explicit On

''' <summary>
''' The part of the geoid service's reply (api/geoid/ght) that GetGeoid reads. The height arrives
''' as a JSON number and is kept as text, since the caller hands it on as a string.
''' </summary>
Public Class clsGeoidData
    Public Property geoidHeight As String
End Class
