Option Strict Off
Option Explicit On

''' <summary>
''' A levelled section between two marks of the modSPath network, with its cost and elevation
''' difference.
''' </summary>
Public Class clsPathSLink
    ''' <summary>The lower-numbered mark of the section.</summary>
    Public Property Node1 As clsPathSNode
    ''' <summary>The higher-numbered mark of the section.</summary>
    Public Property Node2 As clsPathSNode
    ''' <summary>The section's distance in kilometres, the search's cost.</summary>
    Public Property Cost As Single
    ''' <summary>Elevation difference from Node1 to Node2.</summary>
    Public Property ElDif As Double
    ''' <summary>Earliest date the section was run.</summary>
    Public Property FirstDt As Date
    ''' <summary>Latest date the section was run.</summary>
    Public Property LastDt As Date
    ''' <summary>True when the last search's path tree uses this link.</summary>
    Public Property InPathTree As Boolean
End Class
