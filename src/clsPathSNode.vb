Option Strict Off
Option Explicit On

''' <summary>
''' A mark in the levelling network that modSPath builds from the *41*/*42* sections, and its
''' state during FindPathTree's shortest-path search.
''' </summary>
Public Class clsPathSNode
    ''' <summary>Node number, 1 up; Str(Id) is its key in the network's node collection.</summary>
    Public Property Id As Short
    ''' <summary>The mark's station serial number, as text.</summary>
    Public Property SSN As String
    ''' <summary>Longitude in radians.</summary>
    Public Property X As Double
    ''' <summary>Latitude in radians.</summary>
    Public Property Y As Double
    ''' <summary>Elevation (set on the start node of a search).</summary>
    Public Property El As Double
    ''' <summary>Elevation difference of the link by which the search reached this node.</summary>
    Public Property ElDif As Double
    ''' <summary>Shortest cost found so far from the start node.</summary>
    Public Property Dist As Single
    ''' <summary>Search state: 0 not in list, 1 was in list (done), 2 now in list.</summary>
    Public Property NodeStatus As Short
    ''' <summary>The link the shortest path arrives by; Nothing on the start node.</summary>
    Public Property InLink As clsPathSLink
    ''' <summary>
    ''' The links that meet at this node, keyed by the Id (as Str gives it) of the node at the
    ''' other end. Exists from construction.
    ''' </summary>
    Public Property Links As New Collection
End Class
