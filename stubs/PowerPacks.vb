' Stands in for Microsoft.VisualBasic.PowerPacks (Visual Basic Power Packs): the line shapes that
' the designers place in a ShapeContainer, which draws them.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.PowerPacks

    Public MustInherit Class Shape
        Private m_Visible As Boolean = True

        Public Property Name As String
        Public Property Anchor As AnchorStyles = AnchorStyles.Top Or AnchorStyles.Left
        Public Property Parent As ShapeContainer

        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(value As Boolean)
                m_Visible = value
                If Parent IsNot Nothing Then Parent.Invalidate()
            End Set
        End Property

        Friend MustOverride Sub Draw(g As Graphics, color As Color)
    End Class

    Public Class LineShape
        Inherits Shape

        Public Property X1 As Integer
        Public Property Y1 As Integer
        Public Property X2 As Integer
        Public Property Y2 As Integer

        ''' <summary>
        ''' Draws a one-pixel line in the colour the container passes, its fore colour, whereas the
        ''' Power Packs LineShape draws in its own BorderColor, BorderWidth and BorderStyle, which
        ''' this stub does not have.
        ''' </summary>
        Friend Overrides Sub Draw(g As Graphics, color As Color)
            Using pen As New Pen(color)
                g.DrawLine(pen, X1, Y1, X2, Y2)
            End Using
        End Sub
    End Class

    Public Class ShapeCollection
        Inherits Collection(Of Shape)

        Private ReadOnly m_Owner As ShapeContainer

        Friend Sub New(owner As ShapeContainer)
            m_Owner = owner
        End Sub

        Public Sub AddRange(shapes As Shape())
            For Each shape In shapes
                Add(shape)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Shape)
            MyBase.InsertItem(index, item)
            item.Parent = m_Owner
            m_Owner.Invalidate()
        End Sub
    End Class

    ''' <summary>A control that holds shapes and draws the visible ones in its fore colour.</summary>
    Public Class ShapeContainer
        Inherits UserControl

        Public ReadOnly Property Shapes As ShapeCollection

        Public Sub New()
            Shapes = New ShapeCollection(Me)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            For Each shape In Shapes
                If shape.Visible Then shape.Draw(e.Graphics, ForeColor)
            Next
        End Sub
    End Class

End Namespace
