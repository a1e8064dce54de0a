' Stand-in for DevExpress: the XtraLayout layout control and its groups and items, written over plain
' Windows Forms from what the program calls. The controls keep the Location and Size the designer
' gives them; the layout control only paints the group frames and captions and the item captions.
Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraLayout

    Public Enum SizeConstraintsType
        [Default]
        Custom
    End Enum

    ''' <summary>A group or item of the layout tree; Location is relative to the parent group's content.</summary>
    Public MustInherit Class BaseLayoutItem
        Implements ISupportInitialize

        Public Property Name As String
        Public Property Location As Point
        Public Property Size As Size
        Public Property Text As String = String.Empty
        Public Property TextSize As Size
        Public Property TextVisible As Boolean = True

        Private Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Private Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class LayoutControlGroup
        Inherits BaseLayoutItem

        Public ReadOnly Property AppearanceGroup As New AppearanceObject()
        Public Property EnableIndentsWithoutBorders As DefaultBoolean = DefaultBoolean.Default
        Public Property GroupBordersVisible As Boolean = True
        Public ReadOnly Property Items As New List(Of BaseLayoutItem)()
        Public Property Padding As Global.DevExpress.XtraLayout.Utils.Padding
    End Class

    Public Class LayoutControlItem
        Inherits BaseLayoutItem

        Public Property Control As Control
        Public Property MaxSize As Size
        Public Property MinSize As Size
        Public Property SizeConstraintsType As SizeConstraintsType
    End Class

    Public Class EmptySpaceItem
        Inherits BaseLayoutItem

        Public Property AllowHotTrack As Boolean = True
    End Class

    ''' <summary>
    ''' Holds its controls where the designer put them and paints, under them, a frame and caption
    ''' for each bordered group of Root and each visible item caption left of its control.
    ''' </summary>
    Public Class LayoutControl
        Inherits Control
        Implements ISupportInitialize

        Private Shared ReadOnly FrameColor As Color = Color.FromArgb(204, 204, 204)
        Private _root As LayoutControlGroup

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property Root As LayoutControlGroup
            Get
                Return _root
            End Get
            Set(value As LayoutControlGroup)
                _root = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If _root IsNot Nothing Then PaintGroup(e.Graphics, _root, Point.Empty)
        End Sub

        ''' <summary>Paints one group whose Location is measured from origin, then its items.</summary>
        Private Sub PaintGroup(g As Graphics, group As LayoutControlGroup, origin As Point)
            Dim bounds As New Rectangle(origin.X + group.Location.X, origin.Y + group.Location.Y,
                                        group.Size.Width, group.Size.Height)
            Dim content As New Point(bounds.X + group.Padding.Left, bounds.Y + group.Padding.Top)
            If group.GroupBordersVisible Then
                Using pen As New Pen(FrameColor)
                    g.DrawRectangle(pen, bounds.X, bounds.Y, bounds.Width - 1, bounds.Height - 1)
                End Using
                If group.TextVisible Then
                    Dim font As Font = group.AppearanceGroup.GetFont(Me.Font)
                    Dim header As Integer = font.Height + 8
                    TextRenderer.DrawText(g, group.Text, font, New Rectangle(bounds.X + 8, bounds.Y, bounds.Width - 16, header),
                                          group.AppearanceGroup.GetForeColor(ForeColor),
                                          TextFormatFlags.NoPrefix Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
                    content.Y += header
                End If
            End If
            For Each item As BaseLayoutItem In group.Items
                If TypeOf item Is LayoutControlGroup Then
                    PaintGroup(g, DirectCast(item, LayoutControlGroup), content)
                ElseIf TypeOf item Is LayoutControlItem Then
                    PaintItemText(g, DirectCast(item, LayoutControlItem))
                End If
            Next
        End Sub

        Private Sub PaintItemText(g As Graphics, item As LayoutControlItem)
            If Not item.TextVisible OrElse String.IsNullOrEmpty(item.Text) OrElse item.Control Is Nothing Then Return
            Dim width As Integer = If(item.TextSize.Width > 0, item.TextSize.Width,
                                      TextRenderer.MeasureText(item.Text, Font, Size.Empty, TextFormatFlags.NoPrefix).Width)
            Dim target As Control = item.Control
            TextRenderer.DrawText(g, item.Text, Font, New Rectangle(target.Left - width - 8, target.Top, width + 4, target.Height),
                                  ForeColor, TextFormatFlags.NoPrefix Or TextFormatFlags.VerticalCenter)
        End Sub

        Private Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Private Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraLayout.Utils

    ''' <summary>Inner spacing of a layout group, given as (left, right, top, bottom).</summary>
    Public Structure Padding
        Public Sub New(left As Integer, right As Integer, top As Integer, bottom As Integer)
            Me.Left = left
            Me.Right = right
            Me.Top = top
            Me.Bottom = bottom
        End Sub

        Public ReadOnly Property Left As Integer
        Public ReadOnly Property Right As Integer
        Public ReadOnly Property Top As Integer
        Public ReadOnly Property Bottom As Integer
    End Structure

End Namespace
