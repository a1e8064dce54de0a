' Stand-in for DevExpress: the shared appearance, alignment and image types that the DevExpress
' controls in this folder use. Written over plain Windows Forms from what the program calls.
Imports System.IO

Namespace DevExpress.Utils

    Public Enum DefaultBoolean
        [True]
        [False]
        [Default]
    End Enum

    Public Enum WordWrap
        [Default]
        Wrap
        NoWrap
    End Enum

    Public Enum HorzAlignment
        [Default]
        Near
        Center
        Far
    End Enum

    Public Enum VertAlignment
        [Default]
        Top
        Center
        Bottom
    End Enum

    Public Enum SvgImageColorizationMode
        [Default]
        None
        Full
        CommonPalette
    End Enum

    ''' <summary>Which of an appearance's values are in force. Setting one raises the owner's Changed.</summary>
    Public Class AppearanceOptions
        Friend ReadOnly Owner As AppearanceObject
        Private _useFont, _useForeColor, _useBackColor, _useBorderColor, _useTextOptions As Boolean

        Friend Sub New(owner As AppearanceObject)
            Me.Owner = owner
        End Sub

        Public Property UseFont As Boolean
            Get
                Return _useFont
            End Get
            Set(value As Boolean)
                _useFont = value : Owner.OnChanged()
            End Set
        End Property

        Public Property UseForeColor As Boolean
            Get
                Return _useForeColor
            End Get
            Set(value As Boolean)
                _useForeColor = value : Owner.OnChanged()
            End Set
        End Property

        Public Property UseBackColor As Boolean
            Get
                Return _useBackColor
            End Get
            Set(value As Boolean)
                _useBackColor = value : Owner.OnChanged()
            End Set
        End Property

        Public Property UseBorderColor As Boolean
            Get
                Return _useBorderColor
            End Get
            Set(value As Boolean)
                _useBorderColor = value : Owner.OnChanged()
            End Set
        End Property

        Public Property UseTextOptions As Boolean
            Get
                Return _useTextOptions
            End Get
            Set(value As Boolean)
                _useTextOptions = value : Owner.OnChanged()
            End Set
        End Property
    End Class

    Public Class TextOptions
        Private ReadOnly _owner As AppearanceObject
        Private _wordWrap As WordWrap
        Private _hAlignment As HorzAlignment
        Private _vAlignment As VertAlignment

        Friend Sub New(owner As AppearanceObject)
            _owner = owner
        End Sub

        Public Property WordWrap As WordWrap
            Get
                Return _wordWrap
            End Get
            Set(value As WordWrap)
                _wordWrap = value : _owner.OnChanged()
            End Set
        End Property

        Public Property HAlignment As HorzAlignment
            Get
                Return _hAlignment
            End Get
            Set(value As HorzAlignment)
                _hAlignment = value : _owner.OnChanged()
            End Set
        End Property

        Public Property VAlignment As VertAlignment
            Get
                Return _vAlignment
            End Get
            Set(value As VertAlignment)
                _vAlignment = value : _owner.OnChanged()
            End Set
        End Property

        ''' <summary>The TextRenderer flags for these options (left, top and one line by default).</summary>
        Public Function ToTextFormatFlags() As TextFormatFlags
            Dim flags As TextFormatFlags = TextFormatFlags.NoPrefix Or TextFormatFlags.EndEllipsis
            Select Case _hAlignment
                Case HorzAlignment.Center : flags = flags Or TextFormatFlags.HorizontalCenter
                Case HorzAlignment.Far : flags = flags Or TextFormatFlags.Right
            End Select
            Select Case _vAlignment
                Case VertAlignment.Top : flags = flags Or TextFormatFlags.Top
                Case VertAlignment.Bottom : flags = flags Or TextFormatFlags.Bottom
                Case Else : flags = flags Or TextFormatFlags.VerticalCenter
            End Select
            If _wordWrap = WordWrap.Wrap Then flags = flags Or TextFormatFlags.WordBreak
            Return flags
        End Function

        ''' <summary>The ContentAlignment for these options, for controls that take one.</summary>
        Public Function ToContentAlignment() As ContentAlignment
            Dim column As Integer = If(_hAlignment = HorzAlignment.Center, 1, If(_hAlignment = HorzAlignment.Far, 2, 0))
            Dim row As Integer = If(_vAlignment = VertAlignment.Top, 0, If(_vAlignment = VertAlignment.Bottom, 2, 1))
            Return CType(1 << (row * 4 + column), ContentAlignment)
        End Function
    End Class

    ''' <summary>
    ''' Font and colours with the Options that put each in force. Controls listen to Changed and show
    ''' the values again.
    ''' </summary>
    Public Class AppearanceObject
        Private _font As Font
        Private _foreColor As Color = Color.Empty
        Private _backColor As Color = Color.Empty
        Private _borderColor As Color = Color.Empty

        Public Event Changed As EventHandler

        Public Sub New()
            Options = New AppearanceOptions(Me)
            TextOptions = New TextOptions(Me)
        End Sub

        Public ReadOnly Property Options As AppearanceOptions
        Public ReadOnly Property TextOptions As TextOptions

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                _font = value : OnChanged()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return _foreColor
            End Get
            Set(value As Color)
                ' Unlike DevExpress, where assigning ForeColor also turns Options.UseForeColor on,
                ' this stub only stores the colour and raises Changed. GetForeColor therefore
                ' keeps giving the fallback until UseForeColor is set as well. Font, BackColor and
                ' BorderColor behave the same way here.
                _foreColor = value : OnChanged()
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return _backColor
            End Get
            Set(value As Color)
                _backColor = value : OnChanged()
            End Set
        End Property

        Public Property BorderColor As Color
            Get
                Return _borderColor
            End Get
            Set(value As Color)
                _borderColor = value : OnChanged()
            End Set
        End Property

        Friend Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The font in force: this one when UseFont is set and a font is given, else the fallback.</summary>
        Public Function GetFont(fallback As Font) As Font
            Return If(Options.UseFont AndAlso _font IsNot Nothing, _font, fallback)
        End Function

        Public Function GetForeColor(fallback As Color) As Color
            Return If(Options.UseForeColor AndAlso _foreColor <> Color.Empty, _foreColor, fallback)
        End Function

        Public Function GetBackColor(fallback As Color) As Color
            Return If(Options.UseBackColor AndAlso _backColor <> Color.Empty, _backColor, fallback)
        End Function

        Public Function GetBorderColor(fallback As Color) As Color
            Return If(Options.UseBorderColor AndAlso _borderColor <> Color.Empty, _borderColor, fallback)
        End Function

        ''' <summary>Fills the rectangle with the back colour in force (white where none is).</summary>
        Public Sub FillRectangle(cache As Drawing.GraphicsCache, bounds As Rectangle)
            Using brush As New SolidBrush(GetBackColor(Color.White))
                cache.Graphics.FillRectangle(brush, bounds)
            End Using
        End Sub
    End Class

    ''' <summary>The icon settings of an item or control; the stand-in keeps them (SVG is not drawn).</summary>
    Public Class ImageOptions
        Public Property SvgImage As Svg.SvgImage
        Public Property SvgImageSize As Size
        Public Property SvgImageColorizationMode As SvgImageColorizationMode
    End Class

End Namespace

Namespace DevExpress.Utils.Drawing
    ''' <summary>Holds the Graphics of one paint pass.</summary>
    Public Class GraphicsCache
        ''' <summary>
        ''' DevExpress's GraphicsCache also offers drawing methods and cached pens and brushes. This
        ''' stub only keeps the Graphics it is given, so callers draw through its Graphics property.
        ''' </summary>
        Public Sub New(graphics As Graphics)
            Me.Graphics = graphics
        End Sub

        Public ReadOnly Property Graphics As Graphics
    End Class
End Namespace

Namespace DevExpress.Utils.Svg
    ''' <summary>An SVG document kept as its text; the stand-in does not render it.</summary>
    Public Class SvgImage
        Public Sub New(stream As Stream)
            Using reader As New StreamReader(stream)
                SvgText = reader.ReadToEnd()
            End Using
        End Sub

        Public ReadOnly Property SvgText As String
    End Class
End Namespace

Namespace DevExpress.LookAndFeel
    Public Enum LookAndFeelStyle
        Flat
        UltraFlat
        Style3D
        Office2003
        WindowsXP
        Skin
    End Enum

    Public Class UserLookAndFeel
        Public Property Style As LookAndFeelStyle = LookAndFeelStyle.Skin
        Public Property UseDefaultLookAndFeel As Boolean = True
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Controls
    Public Enum BorderStyles
        [Default]
        NoBorder
        Simple
        Flat
        HotFlat
        UltraFlat
        Style3D
        Office2003
    End Enum

    Public Enum ProgressViewStyle
        Solid
        Broken
    End Enum
End Namespace
