Option Strict Off
Option Explicit On

''' <summary>
''' One neighbouring mark from /neighbors41/get_neighbors41 (a JSON list of these) or from a
''' result set of /neighbors41/multi_neighbors (see clsMultineighbor). Every field is a string;
''' Latitude and Longitude carry a leading sign or hemisphere character before the value.
''' </summary>
Public Class clsNeighbor41
    Public Property PID As String
    Public Property VM_NO As String
    Public Property UID As String
    Public Property Designation As String
    Public Property Set_By As String
    Public Property Date_Set As String
    Public Property Mark_Code As String
    Public Property Setting As String
    Public Property Condition As String
    Public Property Rec_By As String
    Public Property Rec_Date As String
    Public Property State As String
    Public Property County As String
    Public Property Stamping As String
    Public Property Latitude As String
    Public Property Longitude As String
End Class

''' <summary>
''' One position's answer from /neighbors41/multi_neighbors, which returns a JSON array of these,
''' one per position sent and in the same order.
''' </summary>
Public Class clsMultineighbor
    ''' <summary>
    ''' The neighbours of that position. An array, because the caller walks it with LBound and
    ''' UBound.
    ''' </summary>
    Public Property results As clsNeighbor41()
End Class
