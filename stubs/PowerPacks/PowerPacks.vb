' Stand-in for Visual Basic PowerPacks: only the line shapes that frmBasis draws.

Namespace Microsoft.VisualBasic.PowerPacks

    Public MustInherit Class Shape
    End Class

    Public Class LineShape
        Inherits Shape
        Public Property Name As String
        Public Property X1 As Integer
        Public Property Y1 As Integer
        Public Property X2 As Integer
        Public Property Y2 As Integer
    End Class

    ''' <summary>
    ''' Paints its lines in the form's text colour and scales them with the form.
    ''' </summary>
    Public Class ShapeContainer
        Inherits Control

        Public ReadOnly Property Shapes As New List(Of Shape)

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Using LinePen As New Pen(ForeColor)
                For Each Line As LineShape In Shapes
                    e.Graphics.DrawLine(LinePen, Line.X1, Line.Y1, Line.X2, Line.Y2)
                Next
            End Using
        End Sub

        Protected Overrides Sub ScaleControl(factor As SizeF, specified As BoundsSpecified)
            MyBase.ScaleControl(factor, specified)
            For Each Line As LineShape In Shapes
                Line.X1 = CInt(Line.X1 * factor.Width)
                Line.X2 = CInt(Line.X2 * factor.Width)
                Line.Y1 = CInt(Line.Y1 * factor.Height)
                Line.Y2 = CInt(Line.Y2 * factor.Height)
            Next
        End Sub
    End Class

End Namespace
