' Holds the form's state (empty-string fields, a collection and a fixed object array) and releases
' the designer's components when the form is disposed.
Partial Public Class frmMain
    Inherits Form

    Private ReadOnly txtTBM As New Collection
    ''' <summary>
    ''' The upper bound is 200, so the array has 201 slots, indexed 0 through 200.
    ''' </summary>
    Private ReadOnly DatItem(200) As Object
    Private Accession As String = ""
    Public strClass As String = ""
    Public Organ As String = ""
    Private ReadOnly ProjLoc As String = ""
    Private ProjStartDt As String = ""
    Private StartDt As String = ""
    Private EndDt As String = ""
    Private ReadOnly strHeader1 As String = ""
    Private ReadOnly strHeader2 As String = ""
    Public DatFile As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block runs the base Dispose even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
