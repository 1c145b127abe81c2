' Builds an ordered line from segments by repeatedly finding an unvisited segment that joins the
' current end point. The first and last five characters of each SegPath are read with Val as point
' numbers. A path whose end matches is first replaced by modMelvolio.ReversePath, and then its
' start is tested. Matches are appended to LineOrder at the next Index and flagged in RunThrough,
' so Index, the end point and the flags carry state from one call to the next.
Option Strict Off
Option Explicit On
Module modAbstract
	
	''' <summary>
	''' Accepts only code "S" segments at level SprLvl. Above level 1 it returns at the first match
	''' whose LoopCode is below 2, after moving SegStartPt to the old end and SegEndPt to the path's
	''' far end. At level 1 every joined match is appended and the end point never moves.
	''' </summary>
	Public Sub GetLevelSpurs(ByRef Index As Short, ByRef SegStartPt As Short, ByRef SegEndPt As Short, ByRef TotSeg As Short, ByRef SprLvl As Short, ByRef LoopCode() As Short, ByRef LineOrder() As Short, ByRef RunThrough() As Boolean, ByRef SpurCode() As String, ByRef SpurLevel() As Short, ByRef SegPath() As String)
		On Error GoTo ErrHandler
		
		Dim Lvl As Short
		
		For Lvl = 1 To TotSeg
			If SpurLevel(Lvl) = SprLvl And Not RunThrough(Lvl) And SpurCode(Lvl) = "S" Then
				If Val(Right(SegPath(Lvl), 5)) = SegEndPt Then SegPath(Lvl) = modMelvolio.ReversePath(SegPath(Lvl))
				If Val(Left(SegPath(Lvl), 5)) = SegEndPt Then
					Index = Index + 1
					LineOrder(Index) = Lvl
					RunThrough(Lvl) = True
					If SprLvl > 1 And LoopCode(Lvl) < 2 Then
						SegStartPt = SegEndPt
						SegEndPt = Val(Right(SegPath(Lvl), 5))
						Exit Sub
					End If
				End If
			End If
		Next Lvl
		
		Exit Sub
		
ErrHandler: 
		MsgBox(Err.Description, MsgBoxStyle.OKOnly, "Get Level Spurs")
		SaveErrorInfo(Err.Description, "", "modAbstract", "GetLevelSpurs")
		
	End Sub
	
	Public Sub GetPerfLine(ByRef Index As Short, ByRef SegEndPt As Short, ByRef TotSeg As Short, ByRef LoopCode() As Short, ByRef LineOrder() As Short, ByRef RunThrough() As Boolean, ByRef SpurCode() As String, ByRef SegPath() As String)
		Dim Lvl As Short
		
		For Lvl = 1 To TotSeg
			If SpurCode(Lvl) = "P" And Not RunThrough(Lvl) Then
				If Val(Right(SegPath(Lvl), 5)) = SegEndPt Then SegPath(Lvl) = modMelvolio.ReversePath(SegPath(Lvl))
				If Val(Left(SegPath(Lvl), 5)) = SegEndPt Then
					Index = Index + 1
					LineOrder(Index) = Lvl
					RunThrough(Lvl) = True
					' A LoopCode of 2 or more is recorded without moving SegEndPt, and scanning
					' continues from the same point.
					If LoopCode(Lvl) < 2 Then
						SegEndPt = Val(Right(SegPath(Lvl), 5))
						Exit For
					End If
				End If
			End If
		Next Lvl
	End Sub
	
	Public Sub GetMainLine(ByRef Index As Short, ByRef SegEndPt As Short, ByRef TotSeg As Short, ByRef LoopCode() As Short, ByRef LineOrder() As Short, ByRef RunThrough() As Boolean, ByRef SpurCode() As String, ByRef SegPath() As String)
		Dim Lvl As Short
		
		For Lvl = 1 To TotSeg
			If SpurCode(Lvl) = "M" And Not RunThrough(Lvl) Then
				If Val(Right(SegPath(Lvl), 5)) = SegEndPt Then SegPath(Lvl) = modMelvolio.ReversePath(SegPath(Lvl))
				If Val(Left(SegPath(Lvl), 5)) = SegEndPt Then
					Index = Index + 1
					LineOrder(Index) = Lvl
					RunThrough(Lvl) = True
					If LoopCode(Lvl) < 2 Then
						SegEndPt = Val(Right(SegPath(Lvl), 5))
						Exit For
					End If
				End If
			End If
		Next Lvl
	End Sub
End Module
