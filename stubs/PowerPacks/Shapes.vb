' Stand-in for Microsoft.VisualBasic.PowerPacks (Shape, LineShape, ShapeContainer), which is not
' to be had here. Only what frmTimeZoneInfo's designer sets: a container control that draws its lines.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.PowerPacks

    ''' <summary>A shape drawn by a ShapeContainer.</summary>
    Public MustInherit Class Shape
        ''' <summary>The shape's name.</summary>
        Public Property Name As String = ""

        ''' <summary>Draws the shape on the container's surface.</summary>
        Protected Friend MustOverride Sub Draw(ByVal g As Graphics, ByVal clr As Color)
    End Class

    ''' <summary>A straight line from (X1, Y1) to (X2, Y2), in the container's coordinates.</summary>
    Public Class LineShape
        Inherits Shape

        ''' <summary>X of the start point.</summary>
        Public Property X1 As Integer
        ''' <summary>Y of the start point.</summary>
        Public Property Y1 As Integer
        ''' <summary>X of the end point.</summary>
        Public Property X2 As Integer
        ''' <summary>Y of the end point.</summary>
        Public Property Y2 As Integer

        Protected Friend Overrides Sub Draw(ByVal g As Graphics, ByVal clr As Color)
            Using p As New Pen(clr)
                g.DrawLine(p, X1, Y1, X2, Y2)
            End Using
        End Sub
    End Class

    ''' <summary>A see-through control that holds shapes and paints them.</summary>
    Public Class ShapeContainer
        Inherits Control

        Private ReadOnly mShapes As New ShapeCollection(Me)

        ''' <summary>Makes an empty container with a see-through background.</summary>
        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.Transparent
        End Sub

        ''' <summary>The shapes this container draws.</summary>
        Public ReadOnly Property Shapes As ShapeCollection
            Get
                Return mShapes
            End Get
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            For Each s As Shape In mShapes
                s.Draw(e.Graphics, ForeColor)
            Next
        End Sub
    End Class

    ''' <summary>The shapes of a ShapeContainer.</summary>
    Public Class ShapeCollection
        Inherits System.Collections.ObjectModel.Collection(Of Shape)

        Private ReadOnly mOwner As Control

        Friend Sub New(ByVal owner As Control)
            mOwner = owner
        End Sub

        ''' <summary>Adds the shapes and redraws the container.</summary>
        Public Sub AddRange(ByVal shapes() As Shape)
            For Each s As Shape In shapes
                Add(s)
            Next
            mOwner.Invalidate()
        End Sub
    End Class

End Namespace
