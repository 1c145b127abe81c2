' Stand-in for Microsoft.Office.Interop.Word: Word is a host program not to be had here.
' Only what DlgTrouble's spell check uses; the text comes back unchanged.

Namespace Microsoft.Office.Interop.Word

    ''' <summary>Word itself: holds the documents.</summary>
    Public Class Application
        Private ReadOnly mDocuments As New Documents()

        ''' <summary>Whether Word's window shows (nothing shows here).</summary>
        Public Property Visible As Boolean

        ''' <summary>The open documents.</summary>
        Public ReadOnly Property Documents As Documents
            Get
                Return mDocuments
            End Get
        End Property

        ''' <summary>Closes Word.</summary>
        Public Sub Quit()
        End Sub
    End Class

    ''' <summary>The open documents of an Application.</summary>
    Public Class Documents
        ''' <summary>Opens a new, empty document.</summary>
        Public Function Add() As Document
            Return New Document()
        End Function
    End Class

    ''' <summary>A document: its text.</summary>
    Public Class Document
        Friend Text As String = ""

        ''' <summary>The part of the text from Start to End (the whole text if they are left out).</summary>
        Public Function Range(Optional ByVal Start As Object = Nothing, Optional ByVal [End] As Object = Nothing) As Range
            Dim s As Integer = If(Start Is Nothing, 0, CInt(Start))
            Dim e As Integer = If([End] Is Nothing, Text.Length, CInt([End]))
            Return New Range(Me, s, e)
        End Function

        ''' <summary>Makes this the active document.</summary>
        Public Sub Activate()
        End Sub

        ''' <summary>Checks the spelling; here it leaves the text as it is.</summary>
        Public Sub CheckSpelling()
        End Sub

        ''' <summary>Closes the document.</summary>
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
        End Sub
    End Class

    ''' <summary>A stretch of a document's text.</summary>
    Public Class Range
        Private ReadOnly mDoc As Document
        Private mStart As Integer
        Private mEnd As Integer

        Friend Sub New(ByVal doc As Document, ByVal start As Integer, ByVal [end] As Integer)
            mDoc = doc
            mStart = Math.Max(0, Math.Min(start, doc.Text.Length))
            mEnd = Math.Max(mStart, Math.Min([end], doc.Text.Length))
        End Sub

        ''' <summary>The text of the range; setting it replaces that stretch of the document.</summary>
        Public Property Text As String
            Get
                Return mDoc.Text.Substring(mStart, mEnd - mStart)
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = ""
                mDoc.Text = mDoc.Text.Substring(0, mStart) & value & mDoc.Text.Substring(mEnd)
                mEnd = mStart + value.Length
            End Set
        End Property
    End Class

End Namespace
