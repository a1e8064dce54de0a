' Stand-in for DevExpress: the bar manager (main menu, toolbars, status bar and popup menus) and
' its items, built over plain Windows Forms MenuStrip/ToolStrip/StatusStrip/ContextMenuStrip.
' Written from what the program calls.
Imports System.ComponentModel

Namespace DevExpress.XtraBars

    Public Enum BarDockStyle
        None
        Left
        Top
        Right
        Bottom
        Standalone
    End Enum

    <Flags>
    Public Enum BarCanDockStyle
        None = 0
        Floating = 1
        Left = 2
        Top = 4
        Right = 8
        Bottom = 16
        Standalone = 32
        All = 63
    End Enum

    Public Enum BarItemPaintStyle
        Standard
        Caption
        CaptionInMenu
        CaptionGlyph
    End Enum

    Public Enum BarItemLinkAlignment
        [Default]
        Left
        Right
    End Enum

    ''' <summary>Where a link is shown; decides which ToolStripItem stands for it.</summary>
    Friend Enum BarPlace
        MenuBar
        DropDown
        Toolbar
        StatusBar
    End Enum

    Public Class BarShortcut
        Public Sub New(key As Keys)
            Me.Key = key
        End Sub

        Public ReadOnly Property Key As Keys
    End Class

    ''' <summary>One item in a bar or menu, as the designer lists it.</summary>
    Public Class LinkPersistInfo
        Public Sub New(item As BarItem)
            Me.New(item, False)
        End Sub

        Public Sub New(item As BarItem, beginGroup As Boolean)
            Me.Item = item
            Me.BeginGroup = beginGroup
        End Sub

        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property BeginGroup As Boolean
    End Class

    ''' <summary>One shown place of an item.</summary>
    Public Class BarItemLink
        Friend Sub New(item As BarItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As BarItem
    End Class

    Public Class ItemClickEventArgs
        Inherits EventArgs

        Public Sub New(item As BarItem, link As BarItemLink)
            Me.Item = item
            Me.Link = link
        End Sub

        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property Link As BarItemLink
    End Class

    Public Class HighlightedLinkChangedEventArgs
        Inherits EventArgs

        Public Sub New(link As BarItemLink)
            Me.Link = link
        End Sub

        ''' <summary>The link under the pointer, or Nothing when the pointer left it.</summary>
        Public ReadOnly Property Link As BarItemLink
    End Class

    Public Class BarItemAppearances
        Public ReadOnly Property Normal As New Utils.AppearanceObject()
        Public ReadOnly Property Hovered As New Utils.AppearanceObject()
        Public ReadOnly Property Pressed As New Utils.AppearanceObject()
    End Class

    Public Class BarOptions
        Public Property AllowQuickCustomization As Boolean = True
        Public Property DrawDragBorder As Boolean = True
        Public Property MultiLine As Boolean
        Public Property UseWholeRow As Boolean
    End Class

    Public Class Bar
        Public Property BarName As String
        Public Property Text As String
        Public Property DockCol As Integer
        Public Property DockRow As Integer
        Public Property DockStyle As BarDockStyle = BarDockStyle.Top
        Public Property CanDockStyle As BarCanDockStyle = BarCanDockStyle.All
        Public ReadOnly Property OptionsBar As New BarOptions()
        Public ReadOnly Property LinksPersistInfo As New List(Of LinkPersistInfo)
    End Class

    ''' <summary>
    ''' An item of the bars. Every ToolStripItem showing it is kept in its places and follows
    ''' Caption, Enabled, Hint and the Normal appearance whenever they change.
    ''' </summary>
    Public Class BarItem
        Inherits Component

        Private ReadOnly _places As New List(Of ToolStripItem)
        Private _caption As String
        Private _hint As String
        Private _enabled As Boolean = True

        Public Event ItemClick(sender As Object, e As ItemClickEventArgs)

        Public Sub New()
            AddHandler ItemAppearance.Normal.Changed, Sub(s, e) UpdatePlaces()
        End Sub

        Public Property Id As Integer
        Public Property Name As String
        Public Property ItemShortcut As BarShortcut
        Public Property PaintStyle As BarItemPaintStyle
        Public Property Alignment As BarItemLinkAlignment
        Public ReadOnly Property ItemAppearance As New BarItemAppearances()
        Public ReadOnly Property ImageOptions As New Utils.ImageOptions()

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value : UpdatePlaces()
            End Set
        End Property

        Public Property Hint As String
            Get
                Return _hint
            End Get
            Set(value As String)
                _hint = value : UpdatePlaces()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value : UpdatePlaces()
            End Set
        End Property

        ''' <summary>Makes the ToolStripItem that shows this item in the given place.</summary>
        Friend Overridable Function CreateToolStripItem(place As BarPlace, manager As BarManager) As ToolStripItem
            Select Case place
                Case BarPlace.Toolbar : Return New ToolStripButton() With {.DisplayStyle = ToolStripItemDisplayStyle.Text}
                Case BarPlace.StatusBar : Return New ToolStripStatusLabel()
            End Select
            Dim menuItem As New ToolStripMenuItem()
            If ItemShortcut IsNot Nothing Then menuItem.ShortcutKeyDisplayString = New KeysConverter().ConvertToString(ItemShortcut.Key)
            Return menuItem
        End Function

        ''' <summary>Creates, wires and records one place of this item.</summary>
        Friend Function CreatePlace(place As BarPlace, manager As BarManager) As ToolStripItem
            Dim tsi As ToolStripItem = CreateToolStripItem(place, manager)
            Dim link As New BarItemLink(Me)
            If place = BarPlace.Toolbar AndAlso Alignment = BarItemLinkAlignment.Right Then tsi.Alignment = ToolStripItemAlignment.Right
            AddHandler tsi.Click, Sub(s, e) OnClick(link)
            AddHandler tsi.MouseEnter, Sub(s, e) If manager IsNot Nothing Then manager.OnHighlightedLinkChanged(link)
            AddHandler tsi.MouseLeave, Sub(s, e) If manager IsNot Nothing Then manager.OnHighlightedLinkChanged(Nothing)
            _places.Add(tsi)
            UpdatePlace(tsi)
            Return tsi
        End Function

        Friend Overridable Sub OnClick(link As BarItemLink)
            If _enabled Then RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me, link))
        End Sub

        Friend Sub UpdatePlaces()
            For Each tsi In _places
                UpdatePlace(tsi)
            Next
        End Sub

        Friend Overridable Sub UpdatePlace(tsi As ToolStripItem)
            tsi.Text = _caption
            tsi.ToolTipText = _hint
            tsi.Enabled = _enabled
            tsi.Font = ItemAppearance.Normal.GetFont(Nothing)
            tsi.ForeColor = ItemAppearance.Normal.GetForeColor(Color.Empty)
        End Sub
    End Class

    Public Class BarButtonItem
        Inherits BarItem
    End Class

    ''' <summary>A menu whose links open as a drop-down; Popup is raised as it opens.</summary>
    Public Class BarSubItem
        Inherits BarItem

        Public Event Popup As EventHandler

        Public ReadOnly Property LinksPersistInfo As New List(Of LinkPersistInfo)

        Friend Overrides Function CreateToolStripItem(place As BarPlace, manager As BarManager) As ToolStripItem
            Dim menuItem As New ToolStripMenuItem()
            BarManager.AddLinks(menuItem.DropDownItems, LinksPersistInfo, BarPlace.DropDown, manager)
            AddHandler menuItem.DropDownOpening, Sub(s, e) RaiseEvent Popup(Me, EventArgs.Empty)
            Return menuItem
        End Function

        Friend Overrides Sub OnClick(link As BarItemLink)
        End Sub
    End Class

    ''' <summary>A caption that takes the free width of its bar.</summary>
    Public Class BarStaticItem
        Inherits BarItem

        Public Property Border As XtraEditors.Controls.BorderStyles

        Friend Overrides Function CreateToolStripItem(place As BarPlace, manager As BarManager) As ToolStripItem
            Return New ToolStripStatusLabel() With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
        End Function
    End Class

    ''' <summary>An editor in a bar; a progress bar editor shows EditValue (0..100).</summary>
    Public Class BarEditItem
        Inherits BarItem

        Private _editValue As Object

        Public Property CanOpenEdit As Boolean = True
        Public Property Edit As XtraEditors.Repository.RepositoryItem
        Public Property EditHeight As Integer = -1
        Public Property EditWidth As Integer = 100

        Public Property EditValue As Object
            Get
                Return _editValue
            End Get
            Set(value As Object)
                _editValue = value : UpdatePlaces()
            End Set
        End Property

        Friend Overrides Function CreateToolStripItem(place As BarPlace, manager As BarManager) As ToolStripItem
            If TypeOf Edit Is XtraEditors.Repository.RepositoryItemProgressBar Then
                Dim bar As New ToolStripProgressBar() With {.AutoSize = False, .Minimum = 0, .Maximum = 100}
                bar.Size = New Size(EditWidth, If(EditHeight > 0, EditHeight, bar.Height))
                Return bar
            End If
            Return New ToolStripLabel()
        End Function

        Friend Overrides Sub UpdatePlace(tsi As ToolStripItem)
            Dim bar = TryCast(tsi, ToolStripProgressBar)
            If bar Is Nothing Then
                MyBase.UpdatePlace(tsi)
                If _editValue IsNot Nothing Then tsi.Text = _editValue.ToString()
                Return
            End If
            bar.ToolTipText = Hint
            bar.Enabled = Enabled
            Dim percent As Integer = If(_editValue Is Nothing, 0, CInt(_editValue))
            bar.Value = Math.Max(bar.Minimum, Math.Min(bar.Maximum, percent))
        End Sub
    End Class

    ''' <summary>The form's strip along one edge; holds the menu, toolbars or status bar and fits their height.</summary>
    Public Class BarDockControl
        Inherits Control

        Public Property Manager As BarManager

        Protected Overrides Sub OnLayout(levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            If Controls.Count = 0 OrElse Not (Dock = DockStyle.Top OrElse Dock = DockStyle.Bottom) Then Return
            Dim height As Integer = 0
            For Each c As Control In Controls
                If c.Visible Then height += c.Height
            Next
            If Me.Height <> height Then Me.Height = height
        End Sub
    End Class

    ''' <summary>
    ''' Builds the bars on its form at EndInit: the MainMenu bar as a MenuStrip and the other top
    ''' bars as ToolStrips (by DockRow) in the top dock control, the StatusBar bar as a StatusStrip
    ''' in the bottom one. Item shortcuts are caught for the whole form by a message filter.
    ''' </summary>
    Public Class BarManager
        Inherits Component
        Implements ISupportInitialize, IMessageFilter

        Private _built As Boolean

        Public Event HighlightedLinkChanged(sender As Object, e As HighlightedLinkChangedEventArgs)

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property AllowCustomization As Boolean = True
        Public Property AllowQuickCustomization As Boolean = True
        Public Property AllowShowToolbarsPopup As Boolean = True
        Public Property ShowScreenTipsInToolbars As Boolean = True
        Public Property MaxItemId As Integer
        Public Property Form As Control
        Public Property MainMenu As Bar
        Public Property StatusBar As Bar
        Public ReadOnly Property Bars As New List(Of Bar)
        Public ReadOnly Property DockControls As New List(Of BarDockControl)
        Public ReadOnly Property Items As New List(Of BarItem)
        Public ReadOnly Property RepositoryItems As New List(Of XtraEditors.Repository.RepositoryItem)

        Private Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Private Sub EndInit() Implements ISupportInitialize.EndInit
            If _built OrElse Form Is Nothing Then Return
            _built = True
            Build()
            Application.AddMessageFilter(Me)
        End Sub

        Private Sub Build()
            Dim top As BarDockControl = DockControls.Find(Function(d) d.Dock = DockStyle.Top)
            Dim bottom As BarDockControl = DockControls.Find(Function(d) d.Dock = DockStyle.Bottom)
            Dim topBars = Bars.Where(Function(b) b.DockStyle = BarDockStyle.Top).OrderBy(Function(b) If(b Is MainMenu, -1, b.DockRow))
            For Each bar In topBars
                If top Is Nothing Then Exit For
                Dim strip As ToolStrip
                If bar Is MainMenu Then
                    strip = New MenuStrip()
                    AddLinks(strip.Items, bar.LinksPersistInfo, BarPlace.MenuBar, Me)
                    If TypeOf Form Is Form Then DirectCast(Form, Form).MainMenuStrip = DirectCast(strip, MenuStrip)
                Else
                    strip = New ToolStrip() With {.GripStyle = ToolStripGripStyle.Hidden, .ShowItemToolTips = ShowScreenTipsInToolbars}
                    AddLinks(strip.Items, bar.LinksPersistInfo, BarPlace.Toolbar, Me)
                End If
                AddStrip(top, strip, bar)
            Next
            If StatusBar IsNot Nothing AndAlso bottom IsNot Nothing Then
                Dim strip As New StatusStrip() With {.SizingGrip = False, .ShowItemToolTips = ShowScreenTipsInToolbars}
                AddLinks(strip.Items, StatusBar.LinksPersistInfo, BarPlace.StatusBar, Me)
                AddStrip(bottom, strip, StatusBar)
            End If
        End Sub

        ''' <summary>Docks the strip below the ones already in the dock control.</summary>
        Private Shared Sub AddStrip(dock As BarDockControl, strip As ToolStrip, bar As Bar)
            strip.Name = bar.BarName
            strip.Text = bar.Text
            ' A StatusStrip keeps its own (bottom) docking: docking it Top would drop the table layout its Spring needs.
            If Not TypeOf strip Is StatusStrip Then strip.Dock = DockStyle.Top
            dock.Controls.Add(strip)
            ' Docking goes from the last child to the first, so the newest strip goes first to end up lowest.
            dock.Controls.SetChildIndex(strip, 0)
        End Sub

        ''' <summary>
        ''' Adds the links as ToolStripItems: a separator before each group (not before the first),
        ''' right-aligned toolbar links at the right end in their order, and in a status bar a
        ''' spring before the first right-aligned link when nothing else takes the free width.
        ''' </summary>
        Friend Shared Sub AddLinks(items As ToolStripItemCollection, links As List(Of LinkPersistInfo), place As BarPlace, manager As BarManager)
            Dim shown As New List(Of ToolStripItem)
            For Each info In links
                Dim right As Boolean = info.Item.Alignment = BarItemLinkAlignment.Right
                If info.BeginGroup AndAlso shown.Count > 0 Then
                    Dim separator As New ToolStripSeparator()
                    If right AndAlso place = BarPlace.Toolbar Then separator.Alignment = ToolStripItemAlignment.Right
                    shown.Add(separator)
                End If
                If right AndAlso place = BarPlace.StatusBar AndAlso
                        Not shown.Exists(Function(t) TypeOf t Is ToolStripStatusLabel AndAlso DirectCast(t, ToolStripStatusLabel).Spring) Then
                    shown.Add(New ToolStripStatusLabel() With {.Spring = True})
                End If
                shown.Add(info.Item.CreatePlace(place, manager))
            Next
            ' A ToolStrip lays right-aligned items out from the right edge, so they go in reversed.
            Dim rightItems = shown.Where(Function(t) t.Alignment = ToolStripItemAlignment.Right).Reverse().ToList()
            items.AddRange(shown.Except(rightItems).Concat(rightItems).ToArray())
        End Sub

        Friend Sub OnHighlightedLinkChanged(link As BarItemLink)
            RaiseEvent HighlightedLinkChanged(Me, New HighlightedLinkChangedEventArgs(link))
        End Sub

        ''' <summary>Raises ItemClick for an enabled item whose shortcut is pressed in the form.</summary>
        Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            Const WM_KEYDOWN As Integer = &H100, WM_SYSKEYDOWN As Integer = &H104
            If m.Msg <> WM_KEYDOWN AndAlso m.Msg <> WM_SYSKEYDOWN Then Return False
            ' Without a window manager (Xvfb) a key can come with no window after a dialog closed;
            ' it then belongs to the form opened last.
            Dim target As Control = Control.FromChildHandle(m.HWnd)
            Dim keyForm As Control = If(target IsNot Nothing, target.FindForm(), Nothing)
            If m.HWnd = IntPtr.Zero AndAlso Application.OpenForms.Count > 0 Then keyForm = Application.OpenForms(Application.OpenForms.Count - 1)
            If keyForm IsNot Form Then Return False
            Dim keyData As Keys = CType(m.WParam.ToInt32() And &HFFFF, Keys) Or Control.ModifierKeys
            Dim item As BarItem = Items.Find(Function(i) i.ItemShortcut IsNot Nothing AndAlso i.ItemShortcut.Key = keyData AndAlso i.Enabled)
            If item Is Nothing Then Return False
            item.OnClick(Nothing)
            Return True
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso _built Then Application.RemoveMessageFilter(Me)
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>A context menu of links shown at a screen point by ShowPopup.</summary>
    Public Class PopupMenu
        Inherits Component
        Implements ISupportInitialize

        Private _menu As ContextMenuStrip

        Public Event BeforePopup As CancelEventHandler

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property Name As String
        Public Property Manager As BarManager
        Public ReadOnly Property LinksPersistInfo As New List(Of LinkPersistInfo)

        Private Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Private Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Sub ShowPopup(screenPoint As Point)
            Dim e As New CancelEventArgs()
            RaiseEvent BeforePopup(Me, e)
            If e.Cancel Then Return
            If _menu Is Nothing Then
                _menu = New ContextMenuStrip() With {.Name = Name}
                BarManager.AddLinks(_menu.Items, LinksPersistInfo, BarPlace.DropDown, Manager)
            End If
            _menu.Show(screenPoint)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso _menu IsNot Nothing Then _menu.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>Editor settings kept by a container; the base of the repository items.</summary>
    Public Class RepositoryItem
        Inherits Component
        Implements ISupportInitialize

        Public Property Name As String
        Public ReadOnly Property Appearance As New Utils.AppearanceObject()

        Public Overridable Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RepositoryItemProgressBar
        Inherits RepositoryItem

        Public Property PercentView As Boolean
        Public Property ProgressViewStyle As Controls.ProgressViewStyle
        Public Property ShowTitle As Boolean
    End Class

End Namespace
