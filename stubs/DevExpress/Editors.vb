' Stand-in for DevExpress: the XtraEditors form, message box and editor controls (panel, label,
' buttons, combo box, track bar, spin, check box, radio group, button edit, picture, hyperlink label
' and split container), written over plain Windows Forms from what the program calls.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports DevExpress.LookAndFeel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    Public Enum LabelAutoSizeMode
        [Default]
        None
        Horizontal
        Vertical
    End Enum

    Public Enum ImageAlignToText
        None
        LeftCenter
    End Enum

    Public Enum SplitFixedPanel
        None
        Panel1
        Panel2
    End Enum

    Friend Module AppearanceHelper
        ''' <summary>
        ''' Shows an appearance's font and colours on a plain control. A colour not in force, or a
        ''' see-through one, leaves the parent's (ambient) value showing.
        ''' </summary>
        Friend Sub ApplyAppearance(target As Control, appearance As AppearanceObject)
            target.Font = appearance.GetFont(Nothing)
            target.ForeColor = appearance.GetForeColor(Color.Empty)
            Dim back As Color = appearance.GetBackColor(Color.Empty)
            target.BackColor = If(back.A < 255, Color.Empty, back)
        End Sub
    End Module

    Public Class XtraForm
        Inherits Form

        ''' <summary>The display's DPI, 96 when it cannot be read (Mono has no Control.DeviceDpi).</summary>
        Public Shadows ReadOnly Property DeviceDpi As Integer
            Get
                ' In this stub the DPI is read from the desktop's Graphics, so a form on a monitor
                ' with a different DPI still gets the desktop value. Form.DeviceDpi on .NET
                ' follows the monitor the form is on.
                Try
                    Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                        If g.DpiX > 0 Then Return CInt(Math.Round(g.DpiX))
                    End Using
                Catch ex As Exception
                    ' No display to ask; the 96 below stands.
                End Try
                Return 96
            End Get
        End Property
    End Class

    Public NotInheritable Class XtraMessageBox
        Private Sub New()
        End Sub

        Public Shared Function Show(owner As IWin32Window, text As String, caption As String,
                                    buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            ' In this stub both overloads pass straight to the standard Windows Forms MessageBox,
            ' so the dialog is the system one, not the skinned dialog that DevExpress
            ' XtraMessageBox draws.
            Return MessageBox.Show(owner, text, caption, buttons, icon)
        End Function

        Public Shared Function Show(owner As IWin32Window, text As String, caption As String,
                                    buttons As MessageBoxButtons, icon As MessageBoxIcon,
                                    defaultButton As MessageBoxDefaultButton) As DialogResult
            Return MessageBox.Show(owner, text, caption, buttons, icon, defaultButton)
        End Function
    End Class

    ''' <summary>A panel with an appearance back colour and an optional 1 px border.</summary>
    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize

        Private _borderStyle As BorderStyles = BorderStyles.Default

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
            AddHandler Appearance.Changed, AddressOf OnAppearanceChanged
        End Sub

        Public ReadOnly Property Appearance As New AppearanceObject()
        ''' <summary>
        ''' In this stub LookAndFeel is created but never read, so no skin or style reaches the
        ''' panel. In DevExpress it decides how the panel is painted.
        ''' </summary>
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel()

        Public Shadows Property BorderStyle As BorderStyles
            Get
                Return _borderStyle
            End Get
            Set(value As BorderStyles)
                _borderStyle = value
                PerformLayout()
                Invalidate()
            End Set
        End Property

        Private ReadOnly Property HasBorder As Boolean
            Get
                Return _borderStyle <> BorderStyles.NoBorder
            End Get
        End Property

        ''' <summary>Docked children stay inside the border.</summary>
        Public Overrides ReadOnly Property DisplayRectangle As Rectangle
            Get
                Dim bounds As Rectangle = MyBase.DisplayRectangle
                If HasBorder Then bounds.Inflate(-1, -1)
                Return bounds
            End Get
        End Property

        Private Sub OnAppearanceChanged(sender As Object, e As EventArgs)
            ApplyAppearance(Me, Appearance)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If HasBorder Then
                Using pen As New Pen(Appearance.GetBorderColor(Color.FromArgb(204, 204, 204)))
                    e.Graphics.DrawRectangle(pen, 0, 0, Width - 1, Height - 1)
                End Using
            End If
        End Sub

        Private Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Private Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>
    ''' Draws its text with the appearance in force and sizes itself to it: Default and Horizontal
    ''' fit width and height to one line (wrapping labels keep their width and fit the height, as
    ''' Vertical does), None keeps the set size.
    ''' </summary>
    Public Class LabelControl
        Inherits Control

        Private _autoSizeMode As LabelAutoSizeMode = LabelAutoSizeMode.Default

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            SetStyle(ControlStyles.Selectable, False)
            TabStop = False
            AddHandler Appearance.Changed, AddressOf OnAppearanceChanged
        End Sub

        Public ReadOnly Property Appearance As New AppearanceObject()
        ''' <summary>
        ''' In this stub OnPaint draws only the text, so ImageOptions and ImageAlignToText are kept
        ''' but never shown. The DevExpress LabelControl draws the image beside the text.
        ''' </summary>
        Public ReadOnly Property ImageOptions As New ImageOptions()
        Public Property ImageAlignToText As ImageAlignToText
        Public Property StyleController As Object

        Public Property AutoSizeMode As LabelAutoSizeMode
            Get
                Return _autoSizeMode
            End Get
            Set(value As LabelAutoSizeMode)
                _autoSizeMode = value
                FitToText()
            End Set
        End Property

        Private Function TextFlags() As TextFormatFlags
            Dim flags As TextFormatFlags
            If Appearance.Options.UseTextOptions Then
                flags = Appearance.TextOptions.ToTextFormatFlags()
            Else
                flags = TextFormatFlags.NoPrefix Or TextFormatFlags.Left Or TextFormatFlags.Top
            End If
            If _autoSizeMode = LabelAutoSizeMode.Vertical Then flags = flags Or TextFormatFlags.WordBreak
            ' Wrapped text is clipped, not ellipsized: Mono drops a last line that only just fits.
            If (flags And TextFormatFlags.WordBreak) <> 0 Then flags = flags And Not TextFormatFlags.EndEllipsis
            Return flags
        End Function

        Private Sub FitToText()
            SetBoundsCore(Left, Top, Width, Height, BoundsSpecified.Size)
            Invalidate()
        End Sub

        Protected Overrides Sub SetBoundsCore(x As Integer, y As Integer, width As Integer, height As Integer, specified As BoundsSpecified)
            If _autoSizeMode <> LabelAutoSizeMode.None AndAlso Not String.IsNullOrEmpty(Text) Then
                If (TextFlags() And TextFormatFlags.WordBreak) <> 0 Then
                    Dim room As New Size(Math.Max(1, width - Padding.Horizontal), Integer.MaxValue)
                    height = TextRenderer.MeasureText(Text, Font, room, TextFormatFlags.NoPrefix Or TextFormatFlags.WordBreak).Height + Padding.Vertical
                Else
                    Dim textSize As Size = TextRenderer.MeasureText(Text, Font, Size.Empty, TextFormatFlags.NoPrefix)
                    width = textSize.Width + Padding.Horizontal
                    height = textSize.Height + Padding.Vertical
                End If
            End If
            MyBase.SetBoundsCore(x, y, width, height, specified)
        End Sub

        Private Sub OnAppearanceChanged(sender As Object, e As EventArgs)
            ApplyAppearance(Me, Appearance)
            FitToText()
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            FitToText()
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            FitToText()
        End Sub

        Protected Overrides Sub OnPaddingChanged(e As EventArgs)
            MyBase.OnPaddingChanged(e)
            FitToText()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim bounds As Rectangle = ClientRectangle
            bounds = New Rectangle(bounds.X + Padding.Left, bounds.Y + Padding.Top,
                                   bounds.Width - Padding.Horizontal, bounds.Height - Padding.Vertical)
            TextRenderer.DrawText(e.Graphics, Text, Font, bounds, ForeColor, TextFlags())
        End Sub
    End Class

    Public Class SimpleButtonImageOptions
        Inherits ImageOptions

        Public Property ImageToTextAlignment As ImageAlignToText
        Public Property ImageToTextIndent As Integer
    End Class

    Public Class SimpleButton
        Inherits Button

        Public Sub New()
            AddHandler Appearance.Changed, Sub(sender, e) ApplyAppearance(Me, Appearance)
        End Sub

        Public ReadOnly Property Appearance As New AppearanceObject()
        ''' <summary>
        ''' In this stub nothing passes ImageOptions (or its alignment and indent) to the underlying
        ''' Button, so no image appears. The DevExpress SimpleButton draws it next to the caption.
        ''' </summary>
        Public ReadOnly Property ImageOptions As New SimpleButtonImageOptions()
    End Class

    Public Class ComboBoxEdit
        Inherits ComboBox

        Public Sub New()
            Properties = New RepositoryItemComboBox(Me)
        End Sub

        Public ReadOnly Property Properties As RepositoryItemComboBox
        Public Property StyleController As Object
    End Class

    ''' <summary>
    ''' An EditValue set while the designer initializes an editor, before its range: it is kept and
    ''' applied once initialization ends.
    ''' </summary>
    Friend Class DeferredEditValue
        Private ReadOnly _apply As Action(Of Object)
        Private _initializing As Boolean
        Private _pendingValue As Object

        Friend Sub New(apply As Action(Of Object))
            _apply = apply
        End Sub

        Friend Sub SetValue(newValue As Object)
            If _initializing Then
                _pendingValue = newValue
            Else
                _apply(newValue)
            End If
        End Sub

        Friend Sub SetInitializing(initializing As Boolean)
            _initializing = initializing
            If Not initializing AndAlso _pendingValue IsNot Nothing Then
                Dim pending As Object = _pendingValue
                _pendingValue = Nothing
                _apply(pending)
            End If
        End Sub
    End Class

    ''' <summary>A track bar whose EditValue is its Value; EditValueChanged follows ValueChanged.</summary>
    Public Class TrackBarControl
        Inherits TrackBar

        Private ReadOnly _editValue As DeferredEditValue

        Public Event EditValueChanged As EventHandler

        Public Sub New()
            Properties = New RepositoryItemTrackBar(Me)
            _editValue = New DeferredEditValue(Sub(newValue) Me.Value = Math.Max(Minimum, Math.Min(Maximum, Convert.ToInt32(newValue))))
            ' Mono raises ValueChanged without calling OnValueChanged, so the event is followed instead.
            AddHandler ValueChanged, Sub(sender, e) RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property Properties As RepositoryItemTrackBar
        Public Property StyleController As Object

        Public Property EditValue As Object
            Get
                Return Me.Value
            End Get
            Set(newValue As Object)
                _editValue.SetValue(newValue)
            End Set
        End Property

        Friend Sub SetInitializing(initializing As Boolean)
            _editValue.SetInitializing(initializing)
        End Sub
    End Class

    ''' <summary>A NumericUpDown whose EditValue is its Value.</summary>
    Public Class SpinEdit
        Inherits NumericUpDown

        Private ReadOnly _editValue As DeferredEditValue

        Public Sub New()
            Properties = New RepositoryItemSpinEdit(Me)
            _editValue = New DeferredEditValue(Sub(newValue) Me.Value = Math.Max(Minimum, Math.Min(Maximum, Convert.ToDecimal(newValue))))
        End Sub

        Public ReadOnly Property Properties As RepositoryItemSpinEdit
        Public Property StyleController As Object

        Public Property EditValue As Object
            Get
                Return Me.Value
            End Get
            Set(newValue As Object)
                _editValue.SetValue(newValue)
            End Set
        End Property

        Friend Sub SetInitializing(initializing As Boolean)
            _editValue.SetInitializing(initializing)
        End Sub
    End Class

    Public Class CheckEdit
        Inherits CheckBox

        Public Sub New()
            Properties = New RepositoryItemCheckEdit(Me)
        End Sub

        Public ReadOnly Property Properties As RepositoryItemCheckEdit
        Public Property StyleController As Object

        Public Property EditValue As Object
            Get
                Return Checked
            End Get
            Set(value As Object)
                Checked = Convert.ToBoolean(value)
            End Set
        End Property
    End Class

    ''' <summary>One radio button per item of Properties.Items, laid out in Properties.Columns columns.</summary>
    Public Class RadioGroup
        Inherits Control

        Private ReadOnly _buttons As New List(Of RadioButton)()
        Private _selectedIndex As Integer = -1
        Private _editValue As Object

        Public Event SelectedIndexChanged As EventHandler

        Public Sub New()
            Properties = New RepositoryItemRadioGroup(Me)
        End Sub

        Public ReadOnly Property Properties As RepositoryItemRadioGroup
        Public Property StyleController As Object

        ''' <summary>The selected item's value; set before the items exist, it selects once they do.</summary>
        Public Property EditValue As Object
            Get
                Return If(_selectedIndex >= 0, Properties.Items(_selectedIndex).Value, _editValue)
            End Get
            Set(value As Object)
                _editValue = value
                SelectedIndex = IndexOfValue(value)
            End Set
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return _selectedIndex
            End Get
            Set(value As Integer)
                If value < 0 OrElse value >= _buttons.Count Then value = -1
                If value = _selectedIndex Then Return
                _selectedIndex = value
                If value >= 0 Then _editValue = Properties.Items(value).Value
                For i As Integer = 0 To _buttons.Count - 1
                    _buttons(i).Checked = (i = value)
                Next
                RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private Function IndexOfValue(value As Object) As Integer
            For i As Integer = 0 To Math.Min(_buttons.Count, Properties.Items.Count) - 1
                If Object.Equals(Properties.Items(i).Value, value) Then Return i
            Next
            Return -1
        End Function

        Friend Sub RebuildButtons()
            For Each button As RadioButton In _buttons
                Controls.Remove(button)
                button.Dispose()
            Next
            _buttons.Clear()
            For Each item As RadioGroupItem In Properties.Items
                Dim button As New RadioButton With {.Text = item.Description}
                AddHandler button.CheckedChanged, AddressOf OnButtonCheckedChanged
                _buttons.Add(button)
                Controls.Add(button)
            Next
            _selectedIndex = -1
            SelectedIndex = IndexOfValue(_editValue)
            PerformLayout()
        End Sub

        Private Sub OnButtonCheckedChanged(sender As Object, e As EventArgs)
            Dim button As RadioButton = DirectCast(sender, RadioButton)
            If button.Checked Then SelectedIndex = _buttons.IndexOf(button)
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            If _buttons.Count = 0 Then Return
            Dim columns As Integer = If(Properties.Columns > 0, Properties.Columns, _buttons.Count)
            Dim rows As Integer = (_buttons.Count + columns - 1) \ columns
            Dim cellWidth As Integer = ClientSize.Width \ columns
            Dim cellHeight As Integer = ClientSize.Height \ rows
            For i As Integer = 0 To _buttons.Count - 1
                _buttons(i).SetBounds((i Mod columns) * cellWidth, (i \ columns) * cellHeight, cellWidth, cellHeight)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' A text box with one push button per Properties.Buttons item. Pressing one raises ButtonClick;
    ''' a click on the text raises Click. While the text is empty, Properties.NullValuePrompt shows
    ''' in grey.
    ''' </summary>
    Public Class ButtonEdit
        Inherits Control

        Private ReadOnly _textBox As TextBox
        Private ReadOnly _buttons As New List(Of Button)()
        Private _value As String = String.Empty
        Private _showingPrompt As Boolean
        Private _updatingText As Boolean

        Public Event ButtonClick As EventHandler(Of ButtonPressedEventArgs)

        Public Sub New()
            _textBox = New TextBox With {.Dock = DockStyle.Fill}
            AddHandler _textBox.TextChanged, AddressOf OnTextBoxTextChanged
            AddHandler _textBox.MouseUp, AddressOf OnTextBoxMouseUp
            AddHandler _textBox.Enter, Sub(sender, e) ShowText()
            AddHandler _textBox.Leave, Sub(sender, e) ShowText()
            Controls.Add(_textBox)
            Properties = New RepositoryItemButtonEdit(Me)
        End Sub

        Public ReadOnly Property Properties As RepositoryItemButtonEdit
        Public Property StyleController As Object

        Public Overrides Property Text As String
            Get
                If _textBox Is Nothing Then Return MyBase.Text
                Return _value
            End Get
            Set(value As String)
                If _textBox Is Nothing Then
                    MyBase.Text = value
                    Return
                End If
                _value = If(value, String.Empty)
                ShowText()
                OnTextChanged(EventArgs.Empty)
            End Set
        End Property

        Friend Sub ShowText()
            Dim prompt As String = Properties.NullValuePrompt
            _showingPrompt = _value.Length = 0 AndAlso Not String.IsNullOrEmpty(prompt) AndAlso
                             (Properties.ReadOnly OrElse Not _textBox.Focused)
            _updatingText = True
            _textBox.ReadOnly = Properties.ReadOnly
            _textBox.Text = If(_showingPrompt, prompt, _value)
            _textBox.ForeColor = If(_showingPrompt, SystemColors.GrayText, SystemColors.WindowText)
            _updatingText = False
        End Sub

        Private Sub OnTextBoxTextChanged(sender As Object, e As EventArgs)
            If _updatingText OrElse _showingPrompt Then Return
            _value = _textBox.Text
            OnTextChanged(EventArgs.Empty)
        End Sub

        Private Sub OnTextBoxMouseUp(sender As Object, e As MouseEventArgs)
            If e.Button = MouseButtons.Left Then OnClick(EventArgs.Empty)
        End Sub

        Friend Sub RebuildButtons()
            For Each button As Button In _buttons
                Controls.Remove(button)
                button.Dispose()
            Next
            _buttons.Clear()
            For Each editorButton As EditorButton In Properties.Buttons
                Dim pressed As EditorButton = editorButton
                Dim button As New Button With {
                    .Dock = DockStyle.Right,
                    .Width = 24,
                    .Text = If(editorButton.Kind = ButtonPredefines.Ellipsis, "...", "v"),
                    .TabStop = False
                }
                AddHandler button.Click, Sub(sender, e) RaiseEvent ButtonClick(Me, New ButtonPressedEventArgs(pressed))
                _buttons.Add(button)
                Controls.Add(button)
            Next
        End Sub
    End Class

    ''' <summary>Holds an SVG image and its settings; the stand-in draws no SVG.</summary>
    Public Class PictureEdit
        Inherits Control

        Public Sub New()
            Properties = New RepositoryItemPictureEdit(Me)
        End Sub

        Public ReadOnly Property Properties As RepositoryItemPictureEdit
        ''' <summary>
        ''' In this stub SvgImage is only stored: nothing paints it, so the control stays blank. The
        ''' DevExpress PictureEdit displays the image.
        ''' </summary>
        Public Property SvgImage As DevExpress.Utils.Svg.SvgImage
    End Class

    Public Class HyperlinkClickEventArgs
        Inherits EventArgs

        Public Property Link As String
    End Class

    ''' <summary>
    ''' Shows Text with its &lt;href=URL&gt;...&lt;/href&gt; tags removed and the tagged part as a link;
    ''' clicking it raises HyperlinkClick with the URL.
    ''' </summary>
    Public Class HyperlinkLabelControl
        Inherits LinkLabel

        ''' <summary>
        ''' In this stub only the first href tag of the text becomes a link, and any other markup,
        ''' such as bold or colour tags, stays as literal text. With AllowHtmlString on, DevExpress
        ''' renders several links and its formatting tags.
        ''' </summary>
        Private Shared ReadOnly LinkPattern As New Regex("<href=([^>]*)>(.*?)</href>", RegexOptions.IgnoreCase)
        Private _rawText As String = String.Empty
        Private _allowHtmlString As Boolean

        Public Event HyperlinkClick As EventHandler(Of HyperlinkClickEventArgs)

        Public Sub New()
            AutoSize = True
            AddHandler Appearance.Changed, Sub(sender, e) ApplyAppearance(Me, Appearance)
        End Sub

        Public ReadOnly Property Appearance As New AppearanceObject()

        Public Property AllowHtmlString As Boolean
            Get
                Return _allowHtmlString
            End Get
            Set(value As Boolean)
                _allowHtmlString = value
                ShowText()
            End Set
        End Property

        ''' <summary>Set: the text with its tags; get: the text as shown.</summary>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                _rawText = If(value, String.Empty)
                ShowText()
            End Set
        End Property

        Private Sub ShowText()
            Dim match As Match = If(_allowHtmlString, LinkPattern.Match(_rawText), Match.Empty)
            If Not match.Success Then
                MyBase.Text = _rawText
                Links.Clear()
                Return
            End If
            MyBase.Text = _rawText.Substring(0, match.Index) & match.Groups(2).Value &
                          _rawText.Substring(match.Index + match.Length)
            Links.Clear()
            Links.Add(match.Index, match.Groups(2).Length, match.Groups(1).Value)
        End Sub

        Protected Overrides Sub OnLinkClicked(e As LinkLabelLinkClickedEventArgs)
            MyBase.OnLinkClicked(e)
            RaiseEvent HyperlinkClick(Me, New HyperlinkClickEventArgs With {.Link = CStr(e.Link.LinkData)})
        End Sub
    End Class

    ''' <summary>One side of a SplitContainerControl.</summary>
    Public Class SplitContainerPanel
        Inherits Panel

        Private ReadOnly _owner As SplitContainerControl
        Private _minSize As Integer

        Friend Sub New(owner As SplitContainerControl)
            _owner = owner
            Cursor = Cursors.Default
        End Sub

        ''' <summary>The narrowest the panel may get (Panel2's only while the control is wide enough).</summary>
        Public Property MinSize As Integer
            Get
                Return _minSize
            End Get
            Set(value As Integer)
                _minSize = value
                _owner.ArrangePanels()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Two panels side by side with a splitter between them that the user can drag. SplitterPosition is
    ''' Panel1's width, held within Panel1.MinSize, Panel1.MaximumSize.Width and Panel2.MinSize.
    ''' </summary>
    Public Class SplitContainerControl
        Inherits Control
        Implements ISupportInitialize

        Private Const SplitterWidth As Integer = 5
        Private _position As Integer = 100
        Private _lastWidth As Integer
        Private _dragging As Boolean
        Private _dragOffset As Integer

        Public Event SplitterPositionChanged As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw, True)
            Panel1 = New SplitContainerPanel(Me)
            Panel2 = New SplitContainerPanel(Me)
            Controls.Add(Panel1)
            Controls.Add(Panel2)
            Cursor = Cursors.VSplit
        End Sub

        Public ReadOnly Property Panel1 As SplitContainerPanel
        Public ReadOnly Property Panel2 As SplitContainerPanel
        ''' <summary>
        ''' In this stub BorderStyle is stored but never read, so no border is drawn whatever its
        ''' value.
        ''' </summary>
        Public Property BorderStyle As BorderStyles
        Public Property FixedPanel As SplitFixedPanel = SplitFixedPanel.Panel1

        ''' <summary>
        ''' In this stub the position is always Panel1's width. In DevExpress it measures the fixed
        ''' panel, so with FixedPanel set to Panel2 it would be Panel2's size.
        ''' </summary>
        Public Property SplitterPosition As Integer
            Get
                Return _position
            End Get
            Set(value As Integer)
                value = ClampPosition(value)
                If value = _position Then Return
                _position = value
                ArrangePanels()
                RaiseEvent SplitterPositionChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private Function ClampPosition(position As Integer) As Integer
            If Panel1 Is Nothing Then Return position
            If Panel1.MaximumSize.Width > 0 Then position = Math.Min(position, Panel1.MaximumSize.Width)
            Dim room As Integer = Width - SplitterWidth - Panel2.MinSize
            If room >= Panel1.MinSize Then position = Math.Min(position, room)
            Return Math.Max(position, Math.Max(0, Panel1.MinSize))
        End Function

        Friend Sub ArrangePanels()
            If Panel2 Is Nothing Then Return
            Dim position As Integer = ClampPosition(_position)
            Panel1.SetBounds(0, 0, position, Height)
            Panel2.SetBounds(position + SplitterWidth, 0, Math.Max(0, Width - position - SplitterWidth), Height)
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            ' Panel1 keeps its width; Panel2 keeps its own, or None keeps the proportion.
            If _lastWidth > 0 AndAlso Width > 0 AndAlso Width <> _lastWidth Then
                If FixedPanel = SplitFixedPanel.Panel2 Then
                    SplitterPosition = _position + Width - _lastWidth
                ElseIf FixedPanel = SplitFixedPanel.None Then
                    SplitterPosition = CInt(_position * CDbl(Width) / _lastWidth)
                End If
            End If
            _lastWidth = Width
            MyBase.OnResize(e)
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            ArrangePanels()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim x As Integer = Panel1.Width + SplitterWidth \ 2
            Using pen As New Pen(Color.FromArgb(204, 204, 204))
                e.Graphics.DrawLine(pen, x, 0, x, Height)
            End Using
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button <> MouseButtons.Left Then Return
            _dragging = True
            _dragOffset = e.X - _position
            Capture = True
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If _dragging Then SplitterPosition = e.X - _dragOffset
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            _dragging = False
            Capture = False
        End Sub

        Private Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Private Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    Public Enum ButtonPredefines
        Combo
        Ellipsis
    End Enum

    Public Enum TextEditStyles
        Standard
        HideTextEditor
    End Enum

    Public Enum PictureSizeMode
        Clip
        Zoom
    End Enum

    Public Class EditorButton
        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
        End Sub

        Public ReadOnly Property Kind As ButtonPredefines
    End Class

    Public Class EditorButtonCollection
        Inherits Collection(Of EditorButton)

        Private ReadOnly _changed As Action

        Friend Sub New(Optional changed As Action = Nothing)
            _changed = changed
        End Sub

        Public Sub AddRange(buttons As EditorButton())
            For Each button As EditorButton In buttons
                Add(button)
            Next
            If _changed IsNot Nothing Then _changed()
        End Sub
    End Class

    Public Class RadioGroupItem
        Public Sub New(value As Object, description As String)
            Me.Value = value
            Me.Description = description
        End Sub

        Public ReadOnly Property Value As Object
        Public ReadOnly Property Description As String
    End Class

    Public Class RadioGroupItemCollection
        Inherits Collection(Of RadioGroupItem)

        Private ReadOnly _changed As Action

        Friend Sub New(changed As Action)
            _changed = changed
        End Sub

        Public Sub AddRange(items As RadioGroupItem())
            For Each item As RadioGroupItem In items
                Add(item)
            Next
            _changed()
        End Sub
    End Class

    Public Class ButtonPressedEventArgs
        Inherits EventArgs

        Public Sub New(button As EditorButton)
            Me.Button = button
        End Sub

        Public ReadOnly Property Button As EditorButton
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>The settings object behind an editor's Properties; the designer brackets it with BeginInit/EndInit.</summary>
    Public MustInherit Class EditorProperties
        Implements ISupportInitialize

        Protected Overridable Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Protected Overridable Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RepositoryItemComboBox
        Inherits EditorProperties

        Private ReadOnly _owner As ComboBox
        Private _textEditStyle As TextEditStyles

        Friend Sub New(owner As ComboBox)
            _owner = owner
        End Sub

        Public ReadOnly Property Items As ComboBox.ObjectCollection
            Get
                Return _owner.Items
            End Get
        End Property

        ''' <summary>
        ''' In this stub the combo box's Buttons collection is kept but never shown or wired, unlike
        ''' DevExpress, where its buttons appear in the editor.
        ''' </summary>
        Public ReadOnly Property Buttons As New EditorButtonCollection()

        ''' <summary>HideTextEditor makes the box a drop-down list; Standard lets the user type.</summary>
        Public Property TextEditStyle As TextEditStyles
            Get
                Return _textEditStyle
            End Get
            Set(value As TextEditStyles)
                _textEditStyle = value
                _owner.DropDownStyle = If(value = TextEditStyles.HideTextEditor, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property
    End Class

    Public Class RepositoryItemTrackBar
        Inherits EditorProperties

        Private ReadOnly _owner As TrackBarControl

        Friend Sub New(owner As TrackBarControl)
            _owner = owner
        End Sub

        Public Property AutoSize As Boolean
            Get
                Return _owner.AutoSize
            End Get
            Set(value As Boolean)
                _owner.AutoSize = value
            End Set
        End Property

        Public Property LargeChange As Integer
            Get
                Return _owner.LargeChange
            End Get
            Set(value As Integer)
                _owner.LargeChange = value
            End Set
        End Property

        Public Property Maximum As Integer
            Get
                Return _owner.Maximum
            End Get
            Set(value As Integer)
                _owner.Maximum = value
            End Set
        End Property

        Public Property Minimum As Integer
            Get
                Return _owner.Minimum
            End Get
            Set(value As Integer)
                _owner.Minimum = value
            End Set
        End Property

        Public Property SmallChange As Integer
            Get
                Return _owner.SmallChange
            End Get
            Set(value As Integer)
                _owner.SmallChange = value
            End Set
        End Property

        Public Property TickFrequency As Integer
            Get
                Return _owner.TickFrequency
            End Get
            Set(value As Integer)
                _owner.TickFrequency = value
            End Set
        End Property

        Public Property TickStyle As TickStyle
            Get
                Return _owner.TickStyle
            End Get
            Set(value As TickStyle)
                _owner.TickStyle = value
            End Set
        End Property

        Protected Overrides Sub BeginInit()
            _owner.SetInitializing(True)
        End Sub

        Protected Overrides Sub EndInit()
            _owner.SetInitializing(False)
        End Sub
    End Class

    ''' <summary>Free-form mask settings; the stand-in keeps them (the spin box takes whole numbers).</summary>
    Public Class EditorMaskSettings
        Private ReadOnly _values As New Dictionary(Of String, Object)()

        ''' <summary>
        ''' In this stub mask settings are only recorded and never read, so the spin box neither
        ''' formats nor restricts input by mask as DevExpress does.
        ''' </summary>
        Public Sub [Set](name As String, value As Object)
            _values(name) = value
        End Sub
    End Class

    Public Class RepositoryItemSpinEdit
        Inherits EditorProperties

        Private ReadOnly _owner As SpinEdit

        Friend Sub New(owner As SpinEdit)
            _owner = owner
        End Sub

        Public ReadOnly Property Buttons As New EditorButtonCollection()
        Public ReadOnly Property MaskSettings As New EditorMaskSettings()
        ''' <summary>
        ''' In this stub IsFloatValue is never read, so it does not change the NumericUpDown's
        ''' DecimalPlaces or how it rounds. In DevExpress, False limits the editor to whole numbers.
        ''' </summary>
        Public Property IsFloatValue As Boolean = True

        Public Property Increment As Decimal
            Get
                Return _owner.Increment
            End Get
            Set(value As Decimal)
                _owner.Increment = value
            End Set
        End Property

        Public Property MaxValue As Decimal
            Get
                Return _owner.Maximum
            End Get
            Set(value As Decimal)
                _owner.Maximum = value
            End Set
        End Property

        Public Property MinValue As Decimal
            Get
                Return _owner.Minimum
            End Get
            Set(value As Decimal)
                _owner.Minimum = value
            End Set
        End Property

        Protected Overrides Sub BeginInit()
            _owner.SetInitializing(True)
        End Sub

        Protected Overrides Sub EndInit()
            _owner.SetInitializing(False)
        End Sub
    End Class

    Public Class RepositoryItemCheckEdit
        Inherits EditorProperties

        Private ReadOnly _owner As CheckEdit

        Friend Sub New(owner As CheckEdit)
            _owner = owner
            AddHandler Appearance.Changed, Sub(sender, e) ApplyAppearance(_owner, Appearance)
        End Sub

        Public ReadOnly Property Appearance As New AppearanceObject()

        Public Property Caption As String
            Get
                Return _owner.Text
            End Get
            Set(value As String)
                _owner.Text = value
            End Set
        End Property
    End Class

    Public Class RepositoryItemRadioGroup
        Inherits EditorProperties

        Private ReadOnly _owner As RadioGroup
        Private _columns As Integer

        Friend Sub New(owner As RadioGroup)
            _owner = owner
            Items = New RadioGroupItemCollection(AddressOf owner.RebuildButtons)
            AddHandler Appearance.Changed, Sub(sender, e) ApplyAppearance(_owner, Appearance)
        End Sub

        Public ReadOnly Property Items As RadioGroupItemCollection
        Public ReadOnly Property Appearance As New AppearanceObject()
        Public Property BorderStyle As BorderStyles

        ''' <summary>How many columns the buttons take; 0 puts them all in one row.</summary>
        Public Property Columns As Integer
            Get
                Return _columns
            End Get
            Set(value As Integer)
                _columns = value
                _owner.PerformLayout()
            End Set
        End Property
    End Class

    Public Class RepositoryItemButtonEdit
        Inherits EditorProperties

        Private ReadOnly _owner As ButtonEdit
        Private _nullValuePrompt As String = String.Empty
        Private _readOnly As Boolean

        Friend Sub New(owner As ButtonEdit)
            _owner = owner
            Buttons = New EditorButtonCollection(AddressOf owner.RebuildButtons)
        End Sub

        Public ReadOnly Property Buttons As EditorButtonCollection
        Public Property NullValuePromptShowForEmptyValue As Boolean

        Public Property NullValuePrompt As String
            Get
                Return _nullValuePrompt
            End Get
            Set(value As String)
                _nullValuePrompt = If(value, String.Empty)
                _owner.ShowText()
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(value As Boolean)
                _readOnly = value
                _owner.ShowText()
            End Set
        End Property
    End Class

    Public Class RepositoryItemPictureEdit
        Inherits EditorProperties

        Private ReadOnly _owner As PictureEdit

        Friend Sub New(owner As PictureEdit)
            _owner = owner
            AddHandler Appearance.Changed, Sub(sender, e) ApplyAppearance(_owner, Appearance)
        End Sub

        Public ReadOnly Property Appearance As New AppearanceObject()
        ''' <summary>
        ''' In this stub these settings (AllowFocused, BorderStyle, ReadOnly, ShowMenu, SizeMode)
        ''' are kept but never applied to the control. For example, ShowMenu opens no context menu,
        ''' and SizeMode does not scale anything.
        ''' </summary>
        Public Property AllowFocused As Boolean = True
        Public Property BorderStyle As BorderStyles
        Public Property [ReadOnly] As Boolean
        Public Property ShowMenu As Boolean = True
        Public Property SizeMode As PictureSizeMode
    End Class

End Namespace
