Option Strict Off
Option Explicit On

''' <summary>
''' The part of the NCAT datum-conversion reply (api/ncat/llh) that NCAT2783ForOne reads: the
''' converted position in degrees, minutes and seconds.
''' </summary>
Public Class clsNCAT
    Public Property destLatDms As String
    Public Property destLonDms As String
End Class
