' Builds a network of survey points joined by measured sections from an observation file, then
' finds least-cost routes through it. NewNetwork must run before LoadNetwork, because loading adds
' to the Nodes and Links collections that NewNetwork creates. LoadNetwork turns each section
' record into a key that starts with its two point ids in ascending order. It keeps the shortest
' measurement for each pair along with its first and last dates, optionally attaches an elevation
' difference from a second file, and then creates nodes and links. FindPathTree runs a
' shortest-path search over those objects, using NodeStatus, Dist and InLink on each node as
' working state that ResetPathTree clears between searches.
Option Explicit On
Module modSPath
    ''' <summary>
    ''' Distinct point ids in sorted order from index 1; index 0 stays empty and seeds the duplicate
    ''' check in LoadNetwork.
    ''' </summary>
    Private arrSSN() As String
    Private Nodes As Collection
    Private Links As Collection
    Private Modified As Boolean
    Private GotPathTree As Boolean
    Private EditMode As Short
    Private Const EDIT_MODE_NONE As Short = 0
    Private Const EDIT_MODE_NEW_NODE As Short = 1
    Private Const EDIT_MODE_NEW_LINK As Short = 2
    Private Const EDIT_MODE_NEW_LINK2 As Short = 22
    Private Const EDIT_MODE_DELETE_NODE As Short = 3
    Private Const EDIT_MODE_DELETE_LINK As Short = 4
    Private Const EDIT_MODE_DELETE_LINK2 As Short = 42
    ''' <summary>
    ''' Scratch references reused while wiring each new link to its two end nodes.
    ''' </summary>
    Private node_1 As clsPathSNode
    Private node_2 As clsPathSNode
    ''' <summary>
    ''' Search states of a node: not yet reached, settled, or waiting in the frontier with a
    ''' tentative distance.
    ''' </summary>
    Private Const NOT_IN_LIST As Short = 0
    Private Const WAS_IN_LIST As Short = 1
    Private Const NOW_IN_LIST As Short = 2
    ''' <summary>
    ''' Starting minimum for each frontier scan; a node is picked only if its distance is below this
    ''' value.
    ''' </summary>
    Private Const INFINITY As Short = 32767
    ''' <summary>
    ''' Maps a point id, read as a number from 0 to 9999, to the Id of its node; an id never loaded
    ''' maps to 0, which no node uses because Ids start at 1.
    ''' </summary>
    Private ReadOnly arrNodes(9999) As Short
    ''' <summary>
    ''' Errors from GetInstData or FTA stop the load, reported through ErrMsg or a message box;
    ''' runtime errors jump to SLNetErr.
    ''' </summary>
    Public Sub LoadNetwork(ByRef ErrMsg As String)
        Dim strElevDiff As String = ""
        Dim Node As New clsPathSNode
        Dim sngDist As Single
        Dim sngPreMile As Single
        Dim sngPostMile As Single
        Dim fh As Short
        Dim ft As Short
        Dim j As Short
        Dim k As Integer
        Dim Link1 As String = ""
        Dim Link2 As String = ""
        Dim e1 As String = ""
        Dim e2 As String = ""
        Dim lk As clsPathSLink
        Dim g As Short
        Dim Nd As clsPathSNode
        Dim i As Short
        Dim WhichLink As String = ""
        Dim strObsRec As String = ""
        Dim m As New clsPathSNode
        Dim strRodInfo As String = ""
        Dim strFileType As String = ""
        Dim strSSN1 As String = ""
        Dim strSSN2 As String = ""
        Dim dt As Date
        Dim Ratio As Single = 0
        Dim sngIcpCode As Single = 0
        Dim strIcp As String = ""
        ErrMsg = ""
        Dim arrPM(0) As String
        Dim arrLinks(0) As String
        Dim arrStartDt(0) As Date
        Dim arrEndDt(0) As Date
        On Error GoTo SLNetErr
        fh = CShort(FreeFile())

        FileOpen(fh, BbkObsFile, OpenMode.Input)

        Do While Not EOF(fh)
            strObsRec = LineInput(fh)
            ' A *40* record sets the instrument and rod for the records after it; the lookups
            ' rerun only when either 8-character field differs from the last one seen.
            If Mid(strObsRec, 7, 4) = "*40*" Then
                If Mid(strObsRec, 20, 8) <> e1 Or Mid(strObsRec, 32, 8) <> e2 Then
                    ' Builds month/day/year from the yymmdd in columns 11-16, read month first
                    ' whatever the culture.
                    dt = DateTime.Parse(Mid(strObsRec, 13, 2) & "/" & Mid(strObsRec, 15, 2) & "/" & Mid(strObsRec, 11, 2), System.Globalization.CultureInfo.InvariantCulture)
                    If Trim(Mid(strObsRec, 20, 8)) <> "" Then
                        e1 = Mid(strObsRec, 20, 8)
                        GetInstData(e1, strIcp, dt, ErrMsg)
                        If ErrMsg <> "" Then
                            FileClose(fh)
                            Exit Sub
                        End If
                        sngIcpCode = CSng(Val(Mid(strIcp, 78, 3)))
                    End If
                    If Trim(Mid(strObsRec, 32, 8)) <> "" Then
                        e2 = Mid(strObsRec, 32, 8)
                        GetRodData(e2, 1, strRodInfo, ErrMsg)
                        ' Rod type HC doubles the divisor used for computed distances.
                        If Mid(strRodInfo, 70, 2) = "HC" Then
                            Ratio = 200
                        Else
                            Ratio = 100
                        End If
                    End If
                End If
            ElseIf Mid(strObsRec, 7, 4) = "*41*" Or Mid(strObsRec, 7, 4) = "*42*" Then 'generate cell records from betas
                ' A blank distance field is computed from the two readings in columns 49-53 and
                ' 54-58, each four digits plus a tenth, scaled by the instrument code over
                ' Ratio*1000. For example, 120.5 and 119.5 with code 50 and Ratio 100 give
                ' 240*50/100000 = 0.120; H doubles the result.
                If Mid(strObsRec, 61, 5) = "     " Then
                    sngPreMile = CSng(Val(Mid(strObsRec, 49, 4)) + Val(Mid(strObsRec, 53, 1)) / 10)
                    sngPostMile = CSng(Val(Mid(strObsRec, 54, 4)) + Val(Mid(strObsRec, 58, 1)) / 10)
                    If Mid(strObsRec, 48, 1) = "F" Then
                        sngDist = (sngPreMile + sngPostMile) * sngIcpCode / (Ratio * 1000)
                    ElseIf Mid(strObsRec, 48, 1) = "H" Then
                        sngDist = (sngPreMile + sngPostMile) * sngIcpCode * 2 / (Ratio * 1000)
                    End If
                    Mid(strObsRec, 61, 5) = Format(sngDist, "0.000")
                Else
                    ' A supplied distance tagged MT is divided by 1000, and one tagged FT by
                    ' 3280.8333, so both end up in kilometres and are written back as 0.000 text
                    ' in the same columns.
                    sngDist = CSng(Val(Mid(strObsRec, 61, 5)))
                    If Mid(strObsRec, 59, 2) = "MT" Then
                        sngDist = sngDist / 1000
                        Mid(strObsRec, 61, 5) = Format(sngDist, "0.000")
                    ElseIf Mid(strObsRec, 59, 2) = "FT" Then
                        sngDist = CSng(sngDist / 3280.83333333333)
                        Mid(strObsRec, 61, 5) = Format(sngDist, "0.000")
                    End If
                End If
                ' ft starts at 0, so entries fill from index 1 and arrLinks(0) stays empty.
                ft = CShort(ft + 1)
                ReDim Preserve arrLinks(ft)
                ' The lower id comes first: the entry copies from record column 17 onward,
                ' swapping the two 4-character ids when needed, and appends the yymmdd date from
                ' columns 11-16. This places the distance at entry positions 45-49 and the
                ' elevation slot at 52-61.
                If Val(Mid(strObsRec, 17, 4)) < Val(Mid(strObsRec, 21, 4)) Then
                    arrLinks(ft) = Mid(strObsRec, 17) & Mid(strObsRec, 11, 6)
                Else
                    arrLinks(ft) = Mid(strObsRec, 21, 4) & Mid(strObsRec, 17, 4) & Mid(strObsRec, 25) & Mid(strObsRec, 11, 6)
                End If
            End If
        Loop
        FileClose(fh)

        ' The grouping below depends on entries for the same pair being adjacent after this sort.
        SortStringList(arrLinks, 1)
        For ft = 1 To UBound(arrLinks)
            Dim NewDt As String = Right(arrLinks(ft), 6)
            dt = CnvDt2(NewDt)
            ' A new pair opens group j. Within a group, the entry with the smaller distance is
            ' kept, so 0.120 and 0.118 for the same pair leave the 0.118 entry. Comparing with
            ' arrLinks(ft-1) works at ft=1 because index 0 is empty.
            If Left(arrLinks(ft), 8) <> Left(arrLinks(ft - 1), 8) Then
                j = CShort(j + 1)
                ReDim Preserve arrPM(j)
                ReDim Preserve arrStartDt(j)
                ReDim Preserve arrEndDt(j)
                arrPM(j) = arrLinks(ft)
                NewDt = Right(arrLinks(ft), 6)
                arrStartDt(j) = CnvDt2(NewDt)
                NewDt = Right(arrLinks(ft), 6)
                arrEndDt(j) = CnvDt2(NewDt)
            Else
                If Val(Mid(arrLinks(ft), 45, 5)) < Val(Mid(arrPM(j), 45, 5)) Then
                    arrPM(j) = arrLinks(ft)
                End If
                ' A positive DateDiff means the stored start is later than dt, so the start moves
                ' to the earliest date; the next line keeps the latest date as the end.
                If DateDiff(DateInterval.Day, dt, arrStartDt(j)) > 0 Then arrStartDt(j) = dt
                If DateDiff(DateInterval.Day, dt, arrEndDt(j)) < 0 Then arrEndDt(j) = dt
            End If
        Next
        Dim arrAbsmp(0) As String
        If IO.File.Exists(AbsFile) Then
            'following section adds ele diff to links
            FTA(AbsFile, arrAbsmp, strFileType, ErrMsg, False)
            If ErrMsg <> "" Then
                MsgBox(ErrMsg)
                Exit Sub
            End If
            For ft = 1 To UBound(arrPM)
                strSSN1 = Left(arrPM(ft), 4)
                strSSN2 = Mid(arrPM(ft), 5, 4)
                Dim a As Integer = LBound(arrAbsmp)
                Dim b As Integer = UBound(arrAbsmp) - 1
                ' Scans the listing until a line starting with @ or an ELEVATION header. A
                ' separator line followed by lines starting with the pair's ids gives the
                ' difference in columns 97-106, negated when the ids appear in reverse order, so
                ' the stored value runs from the lower id to the higher.
                For k = a To b
                    If Left(arrAbsmp(k), 1) = "@" Then Exit For
                    If Mid(arrAbsmp(k), 23, 9) = "ELEVATION" Then Exit For
                    If Left(arrAbsmp(k), 6) = "--  --" Or Left(arrAbsmp(k), 6) = "******" Then
                        If Left(arrAbsmp(k + 1), 4) = strSSN1 And Left(arrAbsmp(k + 2), 4) = strSSN2 Then
                            strElevDiff = Mid(arrAbsmp(k + 1), 97, 10)
                            Mid(arrPM(ft), 52, 10) = strElevDiff
                            Exit For
                        ElseIf Left(arrAbsmp(k + 1), 4) = strSSN2 And Left(arrAbsmp(k + 2), 4) = strSSN1 Then
                            strElevDiff = Fmt(-1 * Val(Mid(arrAbsmp(k + 1), 97, 10)), "###0.00000")
                            Mid(arrPM(ft), 52, 10) = strElevDiff
                            Exit For
                        End If
                    End If
                Next
            Next ft
        End If
        ' Gathers both ids of every kept pair; s(0) stays empty and is skipped below.
        Dim s(j * 2) As String
        k = 0
        For ft = 1 To j
            k = k + 1
            s(k) = Left(arrPM(ft), 4)
            k = k + 1
            s(k) = Mid(arrPM(ft), 5, 4)
        Next
        SortStringList(s, 1)
        i = 0
        ReDim arrSSN(i)
        For ft = LBound(s) To UBound(s)
            ' Since s is sorted, comparing with the last stored id is enough to drop duplicates.
            If s(ft) <> "" And s(ft) <> arrSSN(i) Then
                i = CShort(i + 1)
                ReDim Preserve arrSSN(i)
                arrSSN(i) = s(ft)
                arrNodes(CType(Val(s(ft)), Integer)) = i
            End If
        Next
        g = 0
        For ft = 1 To i
            Nd = New clsPathSNode
            With Nd
                .Id = ft
                .SSN = arrSSN(ft)
                .X = LoR(CType(Val(arrSSN(ft)), Integer))
                .Y = LaR(CType(Val(arrSSN(ft)), Integer))
            End With
            ' Nodes are keyed by Str(Id), which puts a leading space before positive numbers;
            ' Link1 and Link2 are built the same way, so the lookups match.
            Nodes.Add(Nd, Str(Nd.Id))
            If Nd.Id > g Then g = Nd.Id
        Next ft
        For ft = 1 To j
            Link1 = Str(arrNodes(CType(Val(Left(arrPM(ft), 4)), Integer)))
            Link2 = Str(arrNodes(CType(Val(Mid(arrPM(ft), 5, 4)), Integer)))
            lk = New clsPathSLink
            ' A repeated key raises an error handled at SLNetErr. Each link is also added to both
            ' end nodes, keyed by the other node, so a node's Links collection lists its
            ' neighbours.
            Links.Add(lk, Link1 & "-" & Link2)
            node_1 = CType(Nodes.Item(Link1), clsPathSNode)
            node_2 = CType(Nodes.Item(Link2), clsPathSNode)
            With lk
                .Node1 = node_1
                .Node2 = node_2
                ' Cost is the kept distance; ElDif comes from positions 52-61, the slot filled
                ' from the listing.
                .Cost = CSng(Val(Mid(arrPM(ft), 45, 5)))
                .ElDif = Val(Mid(arrPM(ft), 52, 10))
                .FirstDt = arrStartDt(ft)
                .LastDt = arrEndDt(ft)
            End With
            node_1.Links.Add(lk, Link2)
            node_2.Links.Add(lk, Link1)
        Next ft
        Exit Sub
SLNetErr:
        ' FileClose with no argument closes every open file.
        FileClose()
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Discards any loaded network; must run before LoadNetwork.
    ''' </summary>
    Public Sub NewNetwork()
        Links = New Collection
        Nodes = New Collection
        ResetEditMode()
        Modified = False
    End Sub
    Private Sub ResetPathTree()
        ' Nothing to clear unless a search has completed since the last reset.
        If Not GotPathTree Then Exit Sub
        Dim Node As clsPathSNode
        Dim lk As clsPathSLink
        For Each Node In Nodes
            Node.NodeStatus = NOT_IN_LIST
        Next Node
        For Each lk In Links
            lk.InPathTree = False
        Next lk
        GotPathTree = False
    End Sub
    ''' <summary>
    ''' FromPt and ToPt are point ids, translated through arrNodes into node Ids. The sub returns
    ''' the route's ids, the total cost and the summed elevation difference, or an error text in
    ''' ErrMsg.
    ''' </summary>
    Public Sub FindPathTree(ByRef FromPt As Short, ByRef ToPt As Short, _
     ByRef strPath As String, ByRef sngDist As Single, ByRef ElevDiff As Double, ByRef ErrMsg As String)
        Dim Node As clsPathSNode
        Dim PathNode As clsPathSNode
        Dim AdjNode As clsPathSNode
        Dim Link As clsPathSLink
        Dim Col As New Collection
        Dim i As Short
        Dim W As Single
        Dim MinDist As Single
        Dim MinIndex As Short
        Dim StartNode As clsPathSNode = Nothing
        Dim EndNode As clsPathSNode = Nothing
        strPath = ""
        ErrMsg = ""
        On Error GoTo SPErr
        For Each Node In Nodes
            With Node
                ' Because of the ElseIf, FromPt equal to ToPt leaves EndNode unset and yields
                ' "Ending node not found".
                If .Id = arrNodes(FromPt) Then
                    StartNode = Node
                ElseIf .Id = arrNodes(ToPt) Then
                    EndNode = Node
                End If
            End With
        Next
        If StartNode Is Nothing Then
            ErrMsg = "Starting node not found"
            Exit Sub
        End If
        If EndNode Is Nothing Then
            ErrMsg = "Ending node not found"
            Exit Sub
        End If
        ' Clears status flags left by an earlier search before they are reused.
        ResetPathTree()
        StartNode.Dist = 0
        StartNode.El = Val(DesEl(FromPt))
        StartNode.InLink = Nothing
        Col.Add(StartNode)
        ' Dijkstra's method with an unsorted Collection as the frontier: each pass scans every
        ' entry for the least Dist. The search stops once the end node is the closest, because its
        ' distance can no longer drop.
        Do While Col.Count > 0
            MinDist = INFINITY
            For i = 1 To Col.Count
                W = Col.Item(i).Dist
                If W < MinDist Then
                    MinIndex = i
                    MinDist = W
                End If
            Next i
            PathNode = CType(Col.Item(MinIndex), clsPathSNode)
            With PathNode
                If IsNothing(.Id) Then
                    Exit Do
                End If
                If .Id = EndNode.Id Then Exit Do
            End With
            Col.Remove(MinIndex)
            PathNode.NodeStatus = WAS_IN_LIST
            For Each Link In PathNode.Links
                If PathNode Is Link.Node1 Then
                    AdjNode = Link.Node2
                Else
                    AdjNode = Link.Node1
                End If
                ' A newly reached node enters the frontier at the settled distance plus the link
                ' cost. A frontier node is updated only by a shorter route, and settled nodes are
                ' left alone. InLink and ElDif keep the link behind the best distance.
                Select Case AdjNode.NodeStatus
                    Case NOT_IN_LIST
                        Col.Add(AdjNode)
                        AdjNode.NodeStatus = NOW_IN_LIST
                        AdjNode.Dist = MinDist + Link.Cost
                        AdjNode.ElDif = Link.ElDif
                        AdjNode.InLink = Link
                    Case NOW_IN_LIST
                        W = MinDist + Link.Cost
                        If W < AdjNode.Dist Then
                            AdjNode.Dist = W
                            AdjNode.ElDif = Link.ElDif
                            AdjNode.InLink = Link
                        End If
                    Case Else  'node already processed and can be ignored
                End Select
            Next

        Loop
        GotPathTree = True
        ElevDiff = 0
        ' Marks each reached node's InLink as part of the tree. Walking back from the end node, a
        ' link's ElDif runs from Node1 to Node2, so it is added when the node is Node2 and
        ' subtracted when it is Node1. For example, links A-B (1.5) and B-C (-0.4), walked back
        ' from C, give -0.4 + 1.5 = 1.1.
        For Each Node In Nodes
            If Not IsNothing(Node.InLink) Then
                Node.InLink.InPathTree = True
                If Not IsNothing(EndNode.Id) Then
                    If Node.Id = EndNode.Id Then
                        Do
                            ' Ids are gathered from the end node back to the start, each followed
                            ' by a space, and then passed to ReversePath.
                            strPath = strPath & Fmt(Node.SSN, "0000") & " "
                            If Node Is StartNode Then Exit Do
                            If Node.InLink.Node1 Is Node Then
                                ElevDiff = ElevDiff - Node.ElDif
                                Node = Node.InLink.Node2
                            Else
                                ElevDiff = ElevDiff + Node.ElDif
                                Node = Node.InLink.Node1
                            End If
                        Loop
                    End If
                End If
            End If
        Next Node
        strPath = ReversePath(strPath)
        ' The end node's Dist is the summed link cost of the chosen route.
        sngDist = EndNode.Dist
        Exit Sub
SPErr:
        FileClose()
        ' Puts the runtime error text ahead of any message already set.
        ErrMsg = Err.Description & vbCrLf & ErrMsg
    End Sub
    Private Sub ResetEditMode()
        ' Resets only the edit mode and the cursor; the network is left unchanged.
        EditMode = EDIT_MODE_NONE
        Cursor.Current = Cursors.Default
    End Sub
End Module
