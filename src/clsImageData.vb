Option Strict Off
Option Explicit On

''' <summary>
''' One photo of a mark as the photo service lists it in JSON: the mark's PID, the photo date and
''' the photo's file name, all strings.
''' </summary>
Public Class clsImageData
    Public Property pid As String
    Public Property [date] As String
    Public Property filename As String
End Class
