' Stand-in for DevExpress: the data grid (GridControl with one GridView and its columns), built
' over a plain Windows Forms DataGridView that fills the GridControl. Written from what the
' program calls.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.Utils.Drawing
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo

Namespace DevExpress.XtraGrid

    ''' <summary>Hosts the grid: a DataGridView (its only child, Controls(0)) shown through MainView.</summary>
    Public Class GridControl
        Inherits Control
        Implements ISupportInitialize

        Friend ReadOnly Grid As GridDataGridView
        Private _mainView As BaseView
        Private _dataSource As Object

        ''' <summary>Raised for each key pressed on the grid before the grid handles it; set Handled to stop it.</summary>
        Public Event ProcessGridKey As KeyEventHandler

        Public Sub New()
            Grid = New GridDataGridView(Me) With {.Dock = DockStyle.Fill}
            Controls.Add(Grid)
        End Sub

        Public ReadOnly Property ViewCollection As New ViewCollection()

        Public Property MainView As BaseView
            Get
                Return _mainView
            End Get
            Set(value As BaseView)
                _mainView = value
                If value IsNot Nothing Then value.GridControl = Me
            End Set
        End Property

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                Dim view = TryCast(_mainView, GridView)
                If view IsNot Nothing Then view.ApplyLayout()
                Grid.DataSource = value
                Grid.FitColumns()
            End Set
        End Property

        Friend Function RaiseProcessGridKey(keyData As Keys) As Boolean
            Dim e As New KeyEventArgs(keyData)
            RaiseEvent ProcessGridKey(Me, e)
            Return e.Handled
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class ViewCollection
        Inherits Collection(Of BaseView)

        Public Sub AddRange(views As BaseView())
            For Each view In views
                Add(view)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' The DataGridView inside a GridControl. Offers each key to ProcessGridKey first, keeps the
    ''' selection on a right mouse press and skips painting while the view is being updated.
    ''' </summary>
    Friend Class GridDataGridView
        Inherits DataGridView

        Private ReadOnly _owner As GridControl
        ' The key of the press in progress that ProcessGridKey has already seen and left unhandled,
        ' so the later key paths of the same press do not offer it again.
        Private _offeredKey As Keys = Keys.None
        Private _scrollBarShown As Boolean
        Friend UpdateDepth As Integer

        Public Sub New(owner As GridControl)
            _owner = owner
            DoubleBuffered = True
        End Sub

        Private Function OfferKey(keyData As Keys) As Boolean
            If keyData = _offeredKey Then Return False
            If _owner.RaiseProcessGridKey(keyData) Then
                _offeredKey = Keys.None
                Return True
            End If
            _offeredKey = keyData
            Return False
        End Function

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
            _offeredKey = Keys.None
            Return OfferKey(keyData) OrElse MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Protected Overrides Function ProcessDialogKey(keyData As Keys) As Boolean
            Return OfferKey(keyData) OrElse MyBase.ProcessDialogKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If OfferKey(e.KeyData) Then
                e.Handled = True
            Else
                MyBase.OnKeyDown(e)
            End If
            _offeredKey = Keys.None
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            ' The view's MouseUp handler decides what a right click selects.
            If e.Button = MouseButtons.Right Then
                Focus()
                Return
            End If
            Dim hit = HitTest(e.X, e.Y)
            If e.Button = MouseButtons.Left AndAlso MultiSelect AndAlso (ModifierKeys And Keys.Control) = Keys.Control AndAlso hit.Type = DataGridViewHitTestType.Cell Then
                ' Mono's DataGridView drops the other selected rows on Ctrl+click; keep them and
                ' toggle the clicked row.
                Dim kept = SelectedRows.Cast(Of DataGridViewRow)().Select(Function(r) r.Index).ToList()
                MyBase.OnMouseDown(e)
                ClearSelection()
                For Each index In kept
                    Rows(index).Selected = index <> hit.RowIndex
                Next
                If Not kept.Contains(hit.RowIndex) Then Rows(hit.RowIndex).Selected = True
                Return
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If UpdateDepth > 0 Then Return
            MyBase.OnPaint(e)
            ' The space for fill-mode columns changes when the vertical scroll bar comes or goes.
            If VerticalScrollBar.Visible <> _scrollBarShown Then
                _scrollBarShown = VerticalScrollBar.Visible
                FitColumns()
            End If
        End Sub

        ''' <summary>Sizes fill-mode columns to the width (Mono's DataGridView does so only when resized).</summary>
        Friend Sub FitColumns()
            OnResize(EventArgs.Empty)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Base

    Public MustInherit Class BaseView
        Inherits Component

        Private _gridControl As GridControl

        Public Property Name As String

        Public Property GridControl As GridControl
            Get
                Return _gridControl
            End Get
            Set(value As GridControl)
                If value Is _gridControl Then Return
                _gridControl = value
                OnGridControlChanged()
                If value IsNot Nothing AndAlso value.MainView IsNot Me Then value.MainView = Me
            End Set
        End Property

        Friend MustOverride Sub OnGridControlChanged()
    End Class

    Public Class RowCellCustomDrawEventArgs
        Inherits EventArgs

        Friend Sub New(rowHandle As Integer, column As GridColumn, bounds As Rectangle, cache As GraphicsCache, appearance As AppearanceObject)
            Me.RowHandle = rowHandle
            Me.Column = column
            Me.Bounds = bounds
            Me.Cache = cache
            Me.Appearance = appearance
        End Sub

        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Bounds As Rectangle
        Public ReadOnly Property Cache As GraphicsCache
        Public ReadOnly Property Appearance As AppearanceObject
        Public Property Handled As Boolean

        Public ReadOnly Property Graphics As Graphics
            Get
                Return Cache.Graphics
            End Get
        End Property
    End Class

    Public Class FocusedRowChangedEventArgs
        Inherits EventArgs

        Public Sub New(prevFocusedRowHandle As Integer, focusedRowHandle As Integer)
            Me.PrevFocusedRowHandle = prevFocusedRowHandle
            Me.FocusedRowHandle = focusedRowHandle
        End Sub

        Public ReadOnly Property PrevFocusedRowHandle As Integer
        Public ReadOnly Property FocusedRowHandle As Integer
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid

    <Flags>
    Public Enum GridRowCellState
        [Default] = 0
        Selected = 1
    End Enum

    Public Enum DrawFocusRectStyle
        [Default]
        RowFocus
    End Enum

    Public Class RowStyleEventArgs
        Inherits EventArgs

        Friend Sub New(rowHandle As Integer, state As GridRowCellState)
            Me.RowHandle = rowHandle
            Me.State = state
        End Sub

        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property State As GridRowCellState
        Public ReadOnly Property Appearance As New AppearanceObject()
        ''' <summary>When set, the row's colours are used on a selected row instead of the selection colours.</summary>
        Public Property HighPriority As Boolean
    End Class

    Public Class GridViewAppearances
        Public ReadOnly Property HeaderPanel As New AppearanceObject()
        Public ReadOnly Property Row As New AppearanceObject()
    End Class

    Public Class GridOptionsBehavior
        Public Property Editable As Boolean = True
    End Class

    Public Class GridOptionsCustomization
        Public Property AllowGroup As Boolean = True
    End Class

    ''' <summary>
    ''' EnableColumnMenu is never read here, and right-clicking a column header opens no menu.
    ''' DevExpress opens its column header menu by default.
    ''' </summary>
    Public Class GridOptionsMenu
        Public Property EnableColumnMenu As Boolean = True
    End Class

    ''' <summary>
    ''' EnableAppearanceFocusedCell is never read here, and no cell gets a focused look. DevExpress
    ''' by default paints the focused cell in its own appearance.
    ''' </summary>
    Public Class GridOptionsSelection
        Public Property EnableAppearanceFocusedCell As Boolean = True
        Public Property MultiSelect As Boolean
    End Class

    ''' <summary>
    ''' ShowGroupPanel and EnableAppearanceEvenRow are never read in this stub, so no group panel
    ''' and no even-row colours appear. DevExpress shows the group panel by default and paints even
    ''' rows in their own appearance when EnableAppearanceEvenRow is on.
    ''' </summary>
    Public Class GridOptionsView
        Public Property ColumnAutoWidth As Boolean = True
        Public Property EnableAppearanceEvenRow As Boolean
        Public Property ShowGroupPanel As Boolean = True
        Public Property ShowIndicator As Boolean = True
        Public Property ShowVerticalLines As DefaultBoolean = DefaultBoolean.Default
    End Class

    ''' <summary>
    ''' The rows of the grid's DataSource, one per list item; a row handle is the item's index in
    ''' the list and "no row" is negative. Lays the DataGridView out from its columns and options,
    ''' paints the cells itself (RowStyle, CustomDrawCell) and passes the grid's events on.
    ''' </summary>
    Public Class GridView
        Inherits BaseView
        Implements ISupportInitialize

        ' The handle of "no row".
        Friend Const InvalidRowHandle As Integer = Integer.MinValue

        Private _grid As GridDataGridView
        Private _focusedHandle As Integer = InvalidRowHandle
        ' While above zero, the grid's selection events are held back and raised once afterwards.
        Private _holdEvents As Integer
        ' The row whose RowStyle colours are in _rowBack/_rowFore for the paint pass in progress.
        Private _styledRow As Integer = -1
        Private _rowBack, _rowFore As Color

        Public Event RowStyle As EventHandler(Of RowStyleEventArgs)
        Public Event CustomDrawCell As EventHandler(Of RowCellCustomDrawEventArgs)
        Public Event DoubleClick As EventHandler
        Public Event MouseUp As MouseEventHandler
        Public Event FocusedRowChanged As EventHandler(Of FocusedRowChangedEventArgs)
        Public Event SelectionChanged As EventHandler(Of DevExpress.Data.SelectionChangedEventArgs)

        Public ReadOnly Property Appearance As New GridViewAppearances()
        Public ReadOnly Property Columns As New GridColumnCollection()
        Public Property FocusRectStyle As DrawFocusRectStyle
        Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior()
        Public ReadOnly Property OptionsCustomization As New GridOptionsCustomization()
        Public ReadOnly Property OptionsMenu As New GridOptionsMenu()
        Public ReadOnly Property OptionsSelection As New GridOptionsSelection()
        Public ReadOnly Property OptionsView As New GridOptionsView()
        Public Property RowHeight As Integer = -1

        Friend Overrides Sub OnGridControlChanged()
            If _grid IsNot Nothing Then
                RemoveHandler _grid.CellPainting, AddressOf Grid_CellPainting
                RemoveHandler _grid.RowPrePaint, AddressOf Grid_RowPrePaint
                RemoveHandler _grid.SelectionChanged, AddressOf Grid_SelectionChanged
                RemoveHandler _grid.CurrentCellChanged, AddressOf Grid_CurrentCellChanged
                RemoveHandler _grid.DoubleClick, AddressOf Grid_DoubleClick
                RemoveHandler _grid.MouseUp, AddressOf Grid_MouseUp
            End If
            _grid = If(GridControl Is Nothing, Nothing, GridControl.Grid)
            If _grid IsNot Nothing Then
                AddHandler _grid.CellPainting, AddressOf Grid_CellPainting
                AddHandler _grid.RowPrePaint, AddressOf Grid_RowPrePaint
                AddHandler _grid.SelectionChanged, AddressOf Grid_SelectionChanged
                AddHandler _grid.CurrentCellChanged, AddressOf Grid_CurrentCellChanged
                AddHandler _grid.DoubleClick, AddressOf Grid_DoubleClick
                AddHandler _grid.MouseUp, AddressOf Grid_MouseUp
            End If
        End Sub

        ''' <summary>Sets the DataGridView's columns and behaviour from this view's columns and options.</summary>
        Friend Sub ApplyLayout()
            If _grid Is Nothing Then Return
            With _grid
                .AutoGenerateColumns = False
                .ReadOnly = Not OptionsBehavior.Editable
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToOrderColumns = False
                .AllowUserToResizeRows = False
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = OptionsSelection.MultiSelect
                .RowHeadersVisible = OptionsView.ShowIndicator
                .BackgroundColor = SystemColors.Window
                .BorderStyle = BorderStyle.None
                .CellBorderStyle = If(OptionsView.ShowVerticalLines = DefaultBoolean.False, DataGridViewCellBorderStyle.SingleHorizontal, DataGridViewCellBorderStyle.Single)
                .GridColor = Color.FromArgb(226, 230, 236)
                .DefaultCellStyle.Font = Appearance.Row.GetFont(.Font)
                .ColumnHeadersDefaultCellStyle.Font = Appearance.HeaderPanel.GetFont(.Font)
                If RowHeight > 0 Then .RowTemplate.Height = RowHeight
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                .Columns.Clear()
                For Each column In Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex)
                    ' Every column is NotSortable in this stub, so clicking a header never sorts.
                    ' DevExpress sorts by a header click unless sorting is turned off.
                    .Columns.Add(New DataGridViewTextBoxColumn With {
                        .Name = column.Name,
                        .HeaderText = column.Caption,
                        .DataPropertyName = column.FieldName,
                        .SortMode = DataGridViewColumnSortMode.NotSortable,
                        .MinimumWidth = Math.Max(2, column.MinWidth),
                        .Width = Math.Max(Math.Max(2, column.MinWidth), column.Width),
                        .FillWeight = Math.Max(1, column.Width),
                        .Tag = column})
                Next
                If OptionsView.ColumnAutoWidth Then .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                .FitColumns()
            End With
        End Sub

        Private ReadOnly Property List As IList
            Get
                ' GetRow gives Nothing unless the DataSource is itself an IList (a DataTable, for
                ' one, is not). DevExpress's GetRow returns the bound row's object for any data
                ' source it accepts, such as a DataRowView for a DataTable.
                Return If(GridControl Is Nothing, Nothing, TryCast(GridControl.DataSource, IList))
            End Get
        End Property

        Private Function IsGridRow(rowHandle As Integer) As Boolean
            Return _grid IsNot Nothing AndAlso rowHandle >= 0 AndAlso rowHandle < _grid.Rows.Count
        End Function

        Public Function GetRow(rowHandle As Integer) As Object
            Dim items = List
            If items Is Nothing OrElse rowHandle < 0 OrElse rowHandle >= items.Count Then Return Nothing
            Return items(rowHandle)
        End Function

        Public Function GetSelectedRows() As Integer()
            If _grid Is Nothing Then Return New Integer() {}
            Return _grid.SelectedRows.Cast(Of DataGridViewRow)().Select(Function(r) r.Index).Where(Function(i) i >= 0).OrderBy(Function(i) i).ToArray()
        End Function

        Public ReadOnly Property SelectedRowsCount As Integer
            Get
                Return GetSelectedRows().Length
            End Get
        End Property

        Public Function IsRowSelected(rowHandle As Integer) As Boolean
            Return IsGridRow(rowHandle) AndAlso _grid.Rows(rowHandle).Selected
        End Function

        ''' <summary>The focused (current) row, negative when there is none. Setting it keeps the selection.</summary>
        Public Property FocusedRowHandle As Integer
            Get
                If _grid Is Nothing OrElse _grid.CurrentCell Is Nothing OrElse _grid.CurrentCell.RowIndex < 0 Then Return InvalidRowHandle
                Return _grid.CurrentCell.RowIndex
            End Get
            Set(value As Integer)
                ' The setter puts back the selection from before the move, even with MultiSelect
                ' off, so the newly focused row is left unselected unless it was already selected.
                ' A DevExpress view without multiple selection selects the row it focuses.
                If _grid Is Nothing OrElse value = FocusedRowHandle Then Return
                HoldEvents(Sub()
                               Dim selected = GetSelectedRows()
                               If IsGridRow(value) AndAlso _grid.Columns.Count > 0 Then
                                   _grid.CurrentCell = _grid.Rows(value).Cells(0)
                               Else
                                   _grid.CurrentCell = Nothing
                               End If
                               _grid.ClearSelection()
                               For Each handle In selected
                                   _grid.Rows(handle).Selected = True
                               Next
                           End Sub)
            End Set
        End Property

        Public Sub SelectRow(rowHandle As Integer)
            If IsGridRow(rowHandle) Then _grid.Rows(rowHandle).Selected = True
        End Sub

        Public Sub ClearSelection()
            If _grid IsNot Nothing Then _grid.ClearSelection()
        End Sub

        ''' <summary>What lies at a point given in grid-control client coordinates.</summary>
        Public Function CalcHitInfo(pt As Point) As GridHitInfo
            If _grid Is Nothing Then Return New GridHitInfo(False, False, False, False, InvalidRowHandle)
            Dim x = pt.X - _grid.Left, y = pt.Y - _grid.Top
            Dim hit = _grid.HitTest(x, y)
            Select Case hit.Type
                Case DataGridViewHitTestType.Cell
                    If hit.RowIndex >= 0 Then Return New GridHitInfo(True, True, False, False, hit.RowIndex)
                Case DataGridViewHitTestType.RowHeader
                    If hit.RowIndex >= 0 Then Return New GridHitInfo(True, False, False, False, hit.RowIndex)
                Case DataGridViewHitTestType.ColumnHeader
                    Return New GridHitInfo(False, False, True, True, InvalidRowHandle)
            End Select
            Dim inHeader = _grid.ColumnHeadersVisible AndAlso x >= 0 AndAlso x < _grid.Width AndAlso y >= 0 AndAlso y < _grid.ColumnHeadersHeight
            Return New GridHitInfo(False, False, False, inHeader, InvalidRowHandle)
        End Function

        ''' <summary>Stops painting the grid until the matching EndUpdate.</summary>
        Public Sub BeginUpdate()
            If _grid IsNot Nothing Then _grid.UpdateDepth += 1
        End Sub

        Public Sub EndUpdate()
            If _grid Is Nothing OrElse _grid.UpdateDepth = 0 Then Return
            _grid.UpdateDepth -= 1
            If _grid.UpdateDepth = 0 Then _grid.Invalidate()
        End Sub

        ''' <summary>
        ''' Shows every row as the list now stands. The grid is bound anew when the list has gained
        ''' or lost items it was not told of; the focused and selected items stay focused and selected.
        ''' </summary>
        Public Sub RefreshData()
            Dim items = List
            If _grid Is Nothing OrElse items Is Nothing Then Return
            If _grid.Rows.Count <> items.Count Then
                HoldEvents(Sub()
                               Dim focusedItem = GetRow(FocusedRowHandle)
                               Dim selectedItems = GetSelectedRows().Select(Function(h) GetRow(h)).ToList()
                               _grid.DataSource = Nothing
                               _grid.DataSource = GridControl.DataSource
                               If focusedItem IsNot Nothing Then FocusedRowHandle = items.IndexOf(focusedItem)
                               _grid.ClearSelection()
                               For Each item In selectedItems
                                   SelectRow(items.IndexOf(item))
                               Next
                           End Sub)
            End If
            _grid.Invalidate()
        End Sub

        ''' <summary>Repaints one row with its item's current values.</summary>
        Public Sub RefreshRow(rowHandle As Integer)
            If IsGridRow(rowHandle) Then _grid.InvalidateRow(rowHandle)
        End Sub

        ''' <summary>Runs an action that may move the focus and selection several times, then raises each event once if it changed.</summary>
        Private Sub HoldEvents(action As Action)
            Dim selectedBefore = GetSelectedRows()
            _holdEvents += 1
            Try
                action()
            Finally
                _holdEvents -= 1
            End Try
            If Not selectedBefore.SequenceEqual(GetSelectedRows()) Then RaiseEvent SelectionChanged(Me, New DevExpress.Data.SelectionChangedEventArgs())
            CheckFocusedRow()
        End Sub

        Private Sub CheckFocusedRow()
            Dim handle = FocusedRowHandle
            If handle = _focusedHandle Then Return
            Dim previous = _focusedHandle
            _focusedHandle = handle
            RaiseEvent FocusedRowChanged(Me, New FocusedRowChangedEventArgs(previous, handle))
        End Sub

        Private Sub Grid_SelectionChanged(sender As Object, e As EventArgs)
            If _holdEvents > 0 Then Return
            RaiseEvent SelectionChanged(Me, New DevExpress.Data.SelectionChangedEventArgs())
            CheckFocusedRow()
        End Sub

        Private Sub Grid_CurrentCellChanged(sender As Object, e As EventArgs)
            If _holdEvents = 0 Then CheckFocusedRow()
        End Sub

        Private Sub Grid_DoubleClick(sender As Object, e As EventArgs)
            RaiseEvent DoubleClick(Me, e)
        End Sub

        Private Sub Grid_MouseUp(sender As Object, e As MouseEventArgs)
            RaiseEvent MouseUp(Me, New MouseEventArgs(e.Button, e.Clicks, e.X + _grid.Left, e.Y + _grid.Top, e.Delta))
        End Sub

        Private Sub Grid_RowPrePaint(sender As Object, e As DataGridViewRowPrePaintEventArgs)
            If e.RowIndex >= 0 Then StyleRow(e.RowIndex)
        End Sub

        ''' <summary>Raises RowStyle for a row and keeps the colours it is painted in.</summary>
        Private Sub StyleRow(rowHandle As Integer)
            Dim selected = IsRowSelected(rowHandle)
            ' The state passed here is only Selected or Default. DevExpress's GridRowCellState
            ' also carries flags such as Focused, which it sets for the focused row.
            Dim e As New RowStyleEventArgs(rowHandle, If(selected, GridRowCellState.Selected, GridRowCellState.Default))
            RaiseEvent RowStyle(Me, e)
            Dim back = If(selected, _grid.DefaultCellStyle.SelectionBackColor, Appearance.Row.GetBackColor(_grid.DefaultCellStyle.BackColor))
            Dim fore = If(selected, _grid.DefaultCellStyle.SelectionForeColor, Appearance.Row.GetForeColor(_grid.DefaultCellStyle.ForeColor))
            If Not selected OrElse e.HighPriority Then
                back = e.Appearance.GetBackColor(back)
                fore = e.Appearance.GetForeColor(fore)
            End If
            _styledRow = rowHandle
            _rowBack = back
            _rowFore = fore
        End Sub

        Private Sub Grid_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim column = TryCast(_grid.Columns(e.ColumnIndex).Tag, GridColumn)
            If column Is Nothing Then Return
            If e.RowIndex <> _styledRow Then StyleRow(e.RowIndex)

            ' The grid lines lie outside the cell, on its bottom edge (and right edge with vertical lines).
            Dim verticalLines = OptionsView.ShowVerticalLines <> DefaultBoolean.False
            Dim bounds As New Rectangle(e.CellBounds.X, e.CellBounds.Y, e.CellBounds.Width - If(verticalLines, 1, 0), e.CellBounds.Height - 1)
            Dim cellAppearance As New AppearanceObject()
            cellAppearance.Font = column.AppearanceCell.GetFont(Appearance.Row.GetFont(_grid.Font))
            cellAppearance.ForeColor = _rowFore
            cellAppearance.BackColor = _rowBack
            cellAppearance.Options.UseFont = True
            cellAppearance.Options.UseForeColor = True
            cellAppearance.Options.UseBackColor = True
            If column.AppearanceCell.Options.UseTextOptions Then
                cellAppearance.TextOptions.HAlignment = column.AppearanceCell.TextOptions.HAlignment
                cellAppearance.TextOptions.VAlignment = column.AppearanceCell.TextOptions.VAlignment
                cellAppearance.TextOptions.WordWrap = column.AppearanceCell.TextOptions.WordWrap
            End If

            Dim g = e.Graphics
            Dim state = g.Save()
            Try
                g.IntersectClip(bounds)
                Dim args As New RowCellCustomDrawEventArgs(e.RowIndex, column, bounds, New GraphicsCache(g), cellAppearance)
                RaiseEvent CustomDrawCell(Me, args)
                If Not args.Handled Then
                    cellAppearance.FillRectangle(args.Cache, bounds)
                    Dim textBounds As New Rectangle(bounds.X + 4, bounds.Y, bounds.Width - 8, bounds.Height)
                    Dim flags = cellAppearance.TextOptions.ToTextFormatFlags()
                    ' Cells show one line unless wrapping is asked for (Mono's TextRenderer wraps otherwise).
                    If cellAppearance.TextOptions.WordWrap <> WordWrap.Wrap Then flags = flags Or TextFormatFlags.SingleLine
                    TextRenderer.DrawText(g, Convert.ToString(e.FormattedValue), cellAppearance.GetFont(_grid.Font), textBounds,
                                          cellAppearance.GetForeColor(_rowFore), flags)
                End If
            Finally
                g.Restore(state)
            End Try
            Using pen As New Pen(_grid.GridColor)
                g.DrawLine(pen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                If verticalLines Then g.DrawLine(pen, e.CellBounds.Right - 1, e.CellBounds.Top, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
            End Using
            e.Handled = True
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ApplyLayout()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid.ViewInfo

    Public Class GridHitInfo
        Friend Sub New(inRow As Boolean, inRowCell As Boolean, inColumn As Boolean, inColumnPanel As Boolean, rowHandle As Integer)
            Me.InRow = inRow
            Me.InRowCell = inRowCell
            Me.InColumn = inColumn
            Me.InColumnPanel = inColumnPanel
            Me.RowHandle = rowHandle
        End Sub

        Public ReadOnly Property InRow As Boolean
        Public ReadOnly Property InRowCell As Boolean
        Public ReadOnly Property InColumn As Boolean
        Public ReadOnly Property InColumnPanel As Boolean
        Public ReadOnly Property RowHandle As Integer
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Columns

    Public Class GridColumn
        Public ReadOnly Property AppearanceCell As New AppearanceObject()
        Public Property Caption As String
        Public Property FieldName As String
        Public Property MinWidth As Integer
        Public Property Name As String
        ''' <summary>
        ''' Visible and VisibleIndex are independent in this stub, and ApplyLayout shows only
        ''' columns with Visible set, ordered by VisibleIndex. In DevExpress the two are linked: a
        ''' VisibleIndex of zero or more makes a column visible, and -1 hides it.
        ''' </summary>
        Public Property Visible As Boolean
        Public Property VisibleIndex As Integer = -1
        Public Property Width As Integer = 75
    End Class

    Public Class GridColumnCollection
        Inherits Collection(Of GridColumn)

        Public Sub AddRange(columns As GridColumn())
            For Each column In columns
                Add(column)
            Next
        End Sub
    End Class

End Namespace

Namespace DevExpress.Data

    ''' <summary>
    ''' Carries no data in this stub. DevExpress's SelectionChangedEventArgs gives the Action and
    ''' ControllerRow of the change.
    ''' </summary>
    Public Class SelectionChangedEventArgs
        Inherits EventArgs
    End Class

End Namespace
