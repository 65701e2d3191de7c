' Stand-in for Microsoft.VisualBasic.PowerPacks (ShapeContainer, Shape, LineShape), which is not
' to be had here: a container control that draws the straight lines it holds, in its own coordinates.
Imports System.Collections.ObjectModel

Namespace Microsoft.VisualBasic.PowerPacks

    ''' <summary>A shape drawn by the ShapeContainer that holds it.</summary>
    Public MustInherit Class Shape
        Inherits System.ComponentModel.Component

        Private m_BorderWidth As Integer = 1
        Private m_BorderColor As Color = SystemColors.WindowText
        Private m_Visible As Boolean = True

        Public Property Name As String

        ''' <summary>The container that draws this shape; Nothing while it belongs to none.</summary>
        Public Property Parent As ShapeContainer

        Public Property BorderWidth As Integer
            Get
                Return m_BorderWidth
            End Get
            Set(value As Integer)
                m_BorderWidth = value
                Invalidate()
            End Set
        End Property

        Public Property BorderColor As Color
            Get
                Return m_BorderColor
            End Get
            Set(value As Color)
                m_BorderColor = value
                Invalidate()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(value As Boolean)
                m_Visible = value
                Invalidate()
            End Set
        End Property

        Protected Sub Invalidate()
            If Parent IsNot Nothing Then Parent.Invalidate()
        End Sub

        Protected Friend MustOverride Sub Draw(g As Graphics)
    End Class

    ''' <summary>A straight line from (X1, Y1) to (X2, Y2).</summary>
    Public Class LineShape
        Inherits Shape

        Private m_X1, m_Y1, m_X2, m_Y2 As Integer

        Public Property X1 As Integer
            Get
                Return m_X1
            End Get
            Set(value As Integer)
                m_X1 = value
                Invalidate()
            End Set
        End Property

        Public Property Y1 As Integer
            Get
                Return m_Y1
            End Get
            Set(value As Integer)
                m_Y1 = value
                Invalidate()
            End Set
        End Property

        Public Property X2 As Integer
            Get
                Return m_X2
            End Get
            Set(value As Integer)
                m_X2 = value
                Invalidate()
            End Set
        End Property

        Public Property Y2 As Integer
            Get
                Return m_Y2
            End Get
            Set(value As Integer)
                m_Y2 = value
                Invalidate()
            End Set
        End Property

        Protected Friend Overrides Sub Draw(g As Graphics)
            Using pen As New Pen(BorderColor, BorderWidth)
                g.DrawLine(pen, X1, Y1, X2, Y2)
            End Using
        End Sub
    End Class

    ''' <summary>The shapes of a container; adding or removing one redraws the container.</summary>
    Public Class ShapeCollection
        Inherits Collection(Of Shape)

        Private ReadOnly m_Owner As ShapeContainer

        Friend Sub New(owner As ShapeContainer)
            m_Owner = owner
        End Sub

        Public Sub AddRange(shapes As Shape())
            For Each s In shapes
                Add(s)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Shape)
            MyBase.InsertItem(index, item)
            ' Only this collection links a shape to its container. Setting a shape's Parent
            ' directly just stores the value, so the shape stays out of Shapes and OnPaint never
            ' draws it. In PowerPacks, setting Parent also adds the shape to the container's
            ' shapes.
            item.Parent = m_Owner
            m_Owner.Invalidate()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).Parent = Nothing
            MyBase.RemoveItem(index)
            m_Owner.Invalidate()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As Shape)
            Me(index).Parent = Nothing
            MyBase.SetItem(index, item)
            item.Parent = m_Owner
            m_Owner.Invalidate()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each s In Me
                s.Parent = Nothing
            Next
            MyBase.ClearItems()
            m_Owner.Invalidate()
        End Sub
    End Class

    ''' <summary>A transparent control that draws its shapes.</summary>
    Public Class ShapeContainer
        Inherits UserControl

        Public ReadOnly Property Shapes As ShapeCollection

        Public Sub New()
            Shapes = New ShapeCollection(Me)
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.OptimizedDoubleBuffer, True)
            BackColor = Color.Transparent
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            For Each s In Shapes
                If s.Visible Then s.Draw(e.Graphics)
            Next
        End Sub
    End Class

End Namespace
