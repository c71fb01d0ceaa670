' Stand-in for the Visual Basic PowerPacks line shapes (not shipped with Mono, not on NuGet):
' only what frmParametros.Designer.vb calls. A ShapeContainer is a transparent control that
' paints the shapes added to it; a LineShape is a straight line from (X1, Y1) to (X2, Y2).
Namespace Microsoft.VisualBasic.PowerPacks

    ''' <summary>
    ''' Base of the shapes a ShapeContainer paints.
    ''' </summary>
    Public MustInherit Class Shape
        Public Property Name As String = ""

        Friend MustOverride Sub Dibujar(ByVal g As Graphics)
    End Class

    ''' <summary>
    ''' A straight line between two points of its container.
    ''' </summary>
    Public Class LineShape
        Inherits Shape
        Public Property X1 As Integer
        Public Property X2 As Integer
        Public Property Y1 As Integer
        Public Property Y2 As Integer

        Friend Overrides Sub Dibujar(ByVal g As Graphics)
            Using lapiz As New Pen(SystemColors.WindowText)
                g.DrawLine(lapiz, X1, Y1, X2, Y2)
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' The shapes of a container; adding one repaints the container.
    ''' </summary>
    Public Class ShapeCollection
        Inherits Collections.ObjectModel.Collection(Of Shape)
        Private ReadOnly contenedor As ShapeContainer

        Friend Sub New(ByVal c As ShapeContainer)
            contenedor = c
        End Sub

        Public Sub AddRange(ByVal formas() As Shape)
            For Each s As Shape In formas
                Add(s)
            Next
            contenedor.Invalidate()
        End Sub
    End Class

    ''' <summary>
    ''' A transparent control that paints its shapes.
    ''' </summary>
    Public Class ShapeContainer
        Inherits Control
        Public ReadOnly Property Shapes As ShapeCollection

        Public Sub New()
            Shapes = New ShapeCollection(Me)
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            BackColor = Color.Transparent
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            For Each s As Shape In Shapes
                s.Dibujar(e.Graphics)
            Next
        End Sub
    End Class

End Namespace
