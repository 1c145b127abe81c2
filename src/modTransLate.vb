Option Strict Off
Option Explicit On
Imports System.Math
Imports VB = Microsoft.VisualBasic
Partial Module modTransLate
	
	Private Sub ParseTemps(ByRef strTempC As String, ByRef strLower As String, ByRef strUpper As String, ByRef ErrMsg As String)
		'--- For validity checking and parsing of SG Translation Table(s)
		ErrMsg = ""
		strLower = ""
		strUpper = ""
		
		' strTempC is ByRef, so the caller's entry is left trimmed.
		strTempC = Trim(strTempC)
		' A blank entry is not an error; both bounds stay empty.
		If strTempC = "" Then Exit Sub
		
		Select Case Len(strTempC)
			
			Case 6 'both temps +
				
				If InStr(1, strTempC, "-") > 0 Or Not (strTempC Like "######") Then
					ErrMsg = "Invalid probe temperature entry."
				Else
					' Each bound is two digits plus one decimal, e.g. "123456" gives "12.3" and
					' "45.6".
					strLower = Left(strTempC, 2) & "." & Mid(strTempC, 3, 1)
					
					strUpper = Mid(strTempC, 4, 2) & "." & Mid(strTempC, 6, 1)
				End If
				
			Case 7 'lower temp negative, or upper temp negative
				
				If Left(strTempC, 1) = "-" Then 'lower temp negative
					strLower = Left(strTempC, 3) & "." & Mid(strTempC, 4, 1)
					strUpper = Mid(strTempC, 5, 2) & "." & Mid(strTempC, 7, 1)
				ElseIf Mid(strTempC, 4, 1) = "-" Then 'upper temp negative
					strLower = Left(strTempC, 2) & "." & Mid(strTempC, 3, 1)
					' e.g. "123-456" gives "12.3" and "-45.6".
					strUpper = Mid(strTempC, 4, 3) & "." & Mid(strTempC, 7, 1)
				Else
					ErrMsg = "Invalid probe temperature entry."
				End If
				
			Case 8 'both interval temps negative, or both +, just 4 digits
				
				If Left(strTempC, 1) = "-" And Mid(strTempC, 5, 1) = "-" Then
					'both negative
					strLower = Left(strTempC, 3) & "." & Mid(strTempC, 4, 1)
					strUpper = Mid(strTempC, 5, 3) & "." & Mid(strTempC, 8, 1)
				ElseIf IsNumeric(strTempC) Then
					'four-digit entries, old style
					strLower = Left(strTempC, 2) & "." & Mid(strTempC, 3, 2)
					' e.g. "23451862" splits into "23.45" and "18.62" before formatting to one
					' decimal.
					strLower = Format(strLower, "#0.0")
					strUpper = Mid(strTempC, 5, 2) & "." & Mid(strTempC, 7, 2)
					strUpper = Format(strUpper, "#0.0")
				Else
					ErrMsg = "Invalid probe temperature entry."
				End If
				
			Case Else
				ErrMsg = "Invalid probe temperature entry."
		End Select
	End Sub
End Module
