' Stand-in for the Visual Basic PowerPacks line and shape controls (Microsoft.VisualBasic.PowerPacks):
' a ShapeContainer that draws its lines and rectangles on the control that holds it.
' Only the members that PrinoZa's designers and code use are here.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.PowerPacks

    ''' <summary>
    ''' Only Transparent and Solid exist in this stub; the library's FillStyle also has
    ''' hatch-pattern styles, which nothing here could draw.
    ''' </summary>
    Public Enum FillStyle
        Transparent = 0
        Solid = 1
    End Enum

    ''' <summary>Covers its parent and paints the shapes in its Shapes collection.</summary>
    Public Class ShapeContainer
        Inherits Control

        Public ReadOnly Property Shapes As New ShapeCollection(Me)

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.Transparent
            Dock = DockStyle.Fill
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            For Each s As Shape In Shapes
                If s.Visible Then s.Draw(e.Graphics)
            Next
        End Sub

        ''' <summary>The real container shows the controls beneath it where it has no shape: here it
        ''' paints them under its shapes (a label sent to the back stays readable).</summary>
        Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
            MyBase.OnPaintBackground(e)
            If Parent Is Nothing Then Return
            For i As Integer = Parent.Controls.Count - 1 To Parent.Controls.GetChildIndex(Me) + 1 Step -1
                Dim c As Control = Parent.Controls(i)
                If Not c.Visible OrElse Not c.Bounds.IntersectsWith(Bounds) Then Continue For
                Dim state As GraphicsState = e.Graphics.Save()
                e.Graphics.TranslateTransform(c.Left - Left, c.Top - Top)
                e.Graphics.IntersectClip(New Rectangle(Point.Empty, c.Size))
                Dim pe As New PaintEventArgs(e.Graphics, New Rectangle(Point.Empty, c.Size))
                InvokePaintBackground(c, pe)
                InvokePaint(c, pe)
                e.Graphics.Restore(state)
            Next
        End Sub

        ''' <summary>A change to a control beneath it, or to their order, repaints the container.</summary>
        Protected Overrides Sub OnParentChanged(e As EventArgs)
            MyBase.OnParentChanged(e)
            If Parent Is Nothing Then Return
            For Each c As Control In Parent.Controls
                Watch(c)
            Next
            AddHandler Parent.ControlAdded, Sub(s, a) Watch(a.Control)
            AddHandler Parent.Layout, Sub(s, a) Invalidate()
        End Sub

        Private Sub Watch(c As Control)
            If c Is Me Then Return
            AddHandler c.Invalidated, Sub(s, a) Changed(c)
            AddHandler c.LocationChanged, Sub(s, a) Changed(c)
            AddHandler c.SizeChanged, Sub(s, a) Changed(c)
            AddHandler c.VisibleChanged, Sub(s, a) Changed(c)
        End Sub

        Private Sub Changed(c As Control)
            If Parent IsNot Nothing AndAlso c.Parent Is Parent AndAlso Parent.Controls.GetChildIndex(c) > Parent.Controls.GetChildIndex(Me) Then Invalidate()
        End Sub

        ''' <summary>The real container lets a click through where it has no shape: here a mouse
        ''' press goes on to the control beneath it.</summary>
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Dim below As IEnumerable(Of Control) = If(Parent Is Nothing, {}, Parent.Controls.Cast(Of Control).Skip(Parent.Controls.GetChildIndex(Me) + 1))
            For Each c As Control In below
                If c.Visible AndAlso c.Bounds.Contains(Left + e.X, Top + e.Y) Then
                    Dim args As New MouseEventArgs(e.Button, e.Clicks, Left + e.X - c.Left, Top + e.Y - c.Top, e.Delta)
                    GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, {args})
                    Return
                End If
            Next
            MyBase.OnMouseDown(e)
        End Sub
    End Class

    Public Class ShapeCollection
        Inherits System.Collections.ObjectModel.Collection(Of Shape)

        Private ReadOnly _owner As ShapeContainer

        Friend Sub New(owner As ShapeContainer)
            _owner = owner
        End Sub

        Public Sub AddRange(shapes As Shape())
            For Each s As Shape In shapes
                Add(s)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Shape)
            MyBase.InsertItem(index, item)
            item.Parent = _owner
            _owner.Invalidate()
        End Sub
    End Class

    Public MustInherit Class Shape
        Private _visible As Boolean = True
        Private _borderColor As Color = SystemColors.WindowText
        Private _borderWidth As Integer = 1

        Public Property Name As String
        Public Property Parent As ShapeContainer

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Refresh()
            End Set
        End Property

        Public Property BorderColor As Color
            Get
                Return _borderColor
            End Get
            Set(value As Color)
                _borderColor = value
                Refresh()
            End Set
        End Property

        Public Property BorderWidth As Integer
            Get
                Return _borderWidth
            End Get
            Set(value As Integer)
                _borderWidth = value
                Refresh()
            End Set
        End Property

        ''' <summary>Repaints the container that holds the shape.</summary>
        Public Sub Refresh()
            If Parent IsNot Nothing Then Parent.Invalidate()
        End Sub

        Friend MustOverride Sub Draw(g As Graphics)
    End Class

    Public Class LineShape
        Inherits Shape

        Private _x1, _y1, _x2, _y2 As Integer

        Public Property X1 As Integer
            Get
                Return _x1
            End Get
            Set(value As Integer)
                _x1 = value
                Refresh()
            End Set
        End Property

        Public Property Y1 As Integer
            Get
                Return _y1
            End Get
            Set(value As Integer)
                _y1 = value
                Refresh()
            End Set
        End Property

        Public Property X2 As Integer
            Get
                Return _x2
            End Get
            Set(value As Integer)
                _x2 = value
                Refresh()
            End Set
        End Property

        Public Property Y2 As Integer
            Get
                Return _y2
            End Get
            Set(value As Integer)
                _y2 = value
                Refresh()
            End Set
        End Property

        Friend Overrides Sub Draw(g As Graphics)
            Using p As New Pen(BorderColor, BorderWidth)
                g.DrawLine(p, _x1, _y1, _x2, _y2)
            End Using
        End Sub
    End Class

    Public Class RectangleShape
        Inherits Shape

        Private _bounds As New Rectangle(0, 0, 75, 23)

        ''' <summary>
        ''' This stub stores BackColor but never paints it; the library's RectangleShape paints its
        ''' BackColor when the shape's BackStyle is Opaque.
        ''' </summary>
        Public Property BackColor As Color = SystemColors.Control
        ''' <summary>
        ''' FillColor, FillStyle and CornerRadius are plain properties in this stub and do not call
        ''' Refresh, so a change made at run time shows only after something else invalidates the
        ''' container; the library's shapes redraw when these properties change.
        ''' </summary>
        Public Property FillColor As Color = Color.Black
        ''' <summary>
        ''' This stub never reads FillGradientColor, so a Solid fill is always one flat FillColor;
        ''' the library blends FillColor into this colour when a FillGradientStyle other than None
        ''' is set.
        ''' </summary>
        Public Property FillGradientColor As Color = Color.LightGray
        Public Property FillStyle As FillStyle = FillStyle.Transparent
        Public Property CornerRadius As Integer

        Public Property Location As Point
            Get
                Return _bounds.Location
            End Get
            Set(value As Point)
                _bounds.Location = value
                Refresh()
            End Set
        End Property

        Public Property Size As Size
            Get
                Return _bounds.Size
            End Get
            Set(value As Size)
                _bounds.Size = value
                Refresh()
            End Set
        End Property

        Friend Overrides Sub Draw(g As Graphics)
            Using path As GraphicsPath = RoundedRectangle(_bounds, CornerRadius)
                If FillStyle = FillStyle.Solid Then
                    Using b As New SolidBrush(FillColor)
                        g.FillPath(b, path)
                    End Using
                End If
                Using p As New Pen(BorderColor, BorderWidth)
                    g.DrawPath(p, path)
                End Using
            End Using
        End Sub

        Private Shared Function RoundedRectangle(r As Rectangle, radius As Integer) As GraphicsPath
            Dim path As New GraphicsPath()
            Dim d As Integer = Math.Min(radius * 2, Math.Min(r.Width, r.Height))
            If d <= 0 Then
                path.AddRectangle(r)
                Return path
            End If
            path.AddArc(r.X, r.Y, d, d, 180, 90)
            path.AddArc(r.Right - d, r.Y, d, d, 270, 90)
            path.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
            path.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
            path.CloseFigure()
            Return path
        End Function
    End Class

End Namespace
