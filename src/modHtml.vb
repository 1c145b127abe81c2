' Counts the TR elements inside the element with the given ID in the form's browser document,
' returning -1 if that element is absent and 0 with no document.
Option Strict On
Option Explicit On

Module modHtml
	
	Public Function GetTableRowCount(ByVal frm As frmBrowser, ByVal TableID As String) As Integer
		GetTableRowCount = 0
		If Not frm.brwWebBrowser.Document Is Nothing Then
			Dim tbe As HtmlElement = frm.brwWebBrowser.Document.GetElementById(TableID)
			If Not tbe Is Nothing Then
				For Each row As HtmlElement In tbe.GetElementsByTagName("TR")
					GetTableRowCount += 1
				Next
			Else
				GetTableRowCount = -1
			End If
		End If
	End Function
	
End Module
