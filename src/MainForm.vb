' Main window that keeps a list of image items shown in the grid, the current output settings, the
' state of a batch run and the size of the left settings pane. The constructor builds the
' controls, sets SVG icons, binds the grid to the item list and turns on drag-and-drop starting
' from the form itself. Load then restores the window bounds, sets the left pane limits for the
' current DPI, checks the image engine and refreshes the dependent UI. The splitter code turns
' 96-DPI widths into pixels and keeps user drags inside those limits, using _isAdjustingSplitter
' so its own splitter moves are not handled again.
Imports System.ComponentModel
Imports DevExpress.XtraGrid.Views.Grid
Imports WebImagePrivacyOptimizer.Models
Imports WebImagePrivacyOptimizer.Services

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MainForm
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Destinations for the official-site, latest-release and online-manual help commands.
    ''' </summary>
    Private Const UrlOfficialSite As String = "https://vendor.example/"
    Private Const UrlLatestRelease As String = "https://vendor.example/freesoft/"
    Private Const UrlOnlineManual As String = "https://vendor.example/help/web-image-privacy.html"

#Region "左ペイン幅の論理値（96DPI基準）"
    ''' <summary>
    ''' Widths at 96 DPI; they are multiplied by the DPI scale before use, so at 144 DPI (scale 1.5)
    ''' the default, minimum and maximum become 360, 345 and 390 pixels.
    ''' </summary>
    Private Const LeftPaneLogicalWidth As Integer = 240
    Private Const LeftPaneLogicalMinWidth As Integer = 230
    Private Const LeftPaneLogicalMaxWidth As Integer = 260
#End Region

#Region "行背景色定数"
    ''' <summary>
    ''' Row, badge and text colours, grouped by row category (GPS, warning, safe, neutral) and then
    ''' normal versus selected state.
    ''' </summary>
    Private Shared ReadOnly ColorGpsRowBg As Color = Color.FromArgb(254, 242, 242)
    Private Shared ReadOnly ColorGpsRowSelectedBg As Color = Color.FromArgb(254, 226, 226)
    Private Shared ReadOnly ColorGpsText As Color = Color.FromArgb(185, 28, 28)
    Private Shared ReadOnly ColorGpsBadgeBorder As Color = Color.FromArgb(254, 202, 202)

    Private Shared ReadOnly ColorWarnRowBg As Color = Color.FromArgb(255, 251, 235)
    Private Shared ReadOnly ColorWarnRowSelectedBg As Color = Color.FromArgb(254, 243, 199)
    Private Shared ReadOnly ColorWarnBadgeBg As Color = Color.FromArgb(255, 251, 235)
    Private Shared ReadOnly ColorWarnText As Color = Color.FromArgb(180, 83, 9)
    Private Shared ReadOnly ColorWarnBadgeBorder As Color = Color.FromArgb(253, 230, 138)

    Private Shared ReadOnly ColorSafeRowBg As Color = Color.FromArgb(240, 253, 250)
    Private Shared ReadOnly ColorSafeRowSelectedBg As Color = Color.FromArgb(204, 251, 241)
    Private Shared ReadOnly ColorSafeBadgeBg As Color = Color.FromArgb(240, 253, 250)
    Private Shared ReadOnly ColorSafeText As Color = Color.FromArgb(15, 118, 110)
    Private Shared ReadOnly ColorSafeBadgeBorder As Color = Color.FromArgb(181, 229, 223)

    Private Shared ReadOnly ColorNeutralBadgeBg As Color = Color.FromArgb(241, 245, 249)
    Private Shared ReadOnly ColorNeutralText As Color = Color.FromArgb(71, 85, 105)

    Private Shared ReadOnly ColorDropBorder As Color = Color.FromArgb(148, 163, 184)

    Private Shared ReadOnly ColorAccentBlue As Color = Color.FromArgb(0, 84, 158)
    Private Shared ReadOnly ColorAccentTeal As Color = Color.FromArgb(13, 148, 136)
    Private Shared ReadOnly ColorMainNavy As Color = Color.FromArgb(27, 58, 92)

    Private Shared ReadOnly ColorStatusBarAlert As Color = Color.FromArgb(153, 27, 27)
#End Region

    ''' <summary>
    ''' Grid data source (set in the constructor), so items added to or removed from this list show
    ''' in the grid through BindingList change notifications.
    ''' </summary>
    Private ReadOnly _items As New BindingList(Of ImageItem)()
    Private ReadOnly _optimizeService As New MediaOptimizeService()

    ''' <summary>
    ''' Output option defaults used until the user changes them; an empty custom directory goes with
    ''' the source-subfolder option being on.
    ''' </summary>
    Private _doNotEnlarge As Boolean = True
    Private _stripMetadata As Boolean = True
    Private _preserveColorProfile As Boolean = True
    Private _useSourceOptimizedSubfolder As Boolean = True
    Private _customOutputDirectory As String = String.Empty

    ''' <summary>
    ''' Holds the cancellation source for the running batch and is Nothing when no batch is running;
    ''' _isBusy and _isEngineReady track whether a run is active and whether the engine passed its
    ''' startup check.
    ''' </summary>
    Private _workCts As System.Threading.CancellationTokenSource = Nothing
    Private _isBusy As Boolean = False
    Private _isEngineReady As Boolean = False

    ''' <summary>
    ''' Result and output folder of the last finished batch.
    ''' </summary>
    Private _lastSummary As BatchOptimizeSummary = Nothing
    Private _lastOutputDirectory As String = String.Empty

    ''' <summary>
    ''' Records that the user tried to close the window while a batch was running.
    ''' </summary>
    Private _closeRequestedWhileBusy As Boolean = False

    ''' <summary>
    ''' True while code itself moves the splitter, so the SplitterPositionChanged handler does not
    ''' clamp or recurse.
    ''' </summary>
    Private _isAdjustingSplitter As Boolean = False

    Private components As System.ComponentModel.IContainer

    '   メインメニュー構成
    '   ボタン定義 - ファイル（入力）
    '   ボタン定義 - ファイル（出力フォルダを開く等）
    '   ボタン定義 - 編集
    '   ボタン定義 - 実行
    '   ボタン定義 - ヘルプ
    '   ボタン定義 - ヘルプ（ツールバー用）
    '   ステータスバー
    '   ボタン定義 - 画像グリッド右クリックメニュー
    '   メインレイアウト - 書き出し設定
    '   メインレイアウト - 右ペイン（ヘッダー行・グリッド・空状態オーバーレイ）
    '   グリッドコントロール
    '   処理完了サマリーカード

    Public Sub New()
        InitializeComponent()

        ' Runs after InitializeComponent, because the icon, grid and drag-drop setup all use
        ' controls created there.
        AppIconHelper.ApplyFormIcon(Me)

        ApplySvgIcons()

        grdImages.DataSource = _items

        InitializeDragDropRecursive(Me)
    End Sub

#Region "SVG アイコン適用（PNG ビットマップは使わない）"

    ''' <summary>
    ''' Toolbar, menu and context items get 16-pixel icons; the open-output-folder button gets a
    ''' larger 18-pixel icon.
    ''' </summary>
    Private Sub ApplySvgIcons()
        Dim iconSize16 As New Size(16, 16)
        Dim overlayIconSize18 As New Size(18, 18)

        AssignBarItemIcon(bbiAddFiles, "AddFiles", iconSize16)
        AssignBarItemIcon(bbiAddFolder, "AddFolder", iconSize16)
        AssignBarItemIcon(bbiRemoveSelected, "RemoveRow", iconSize16)
        AssignBarItemIcon(bbiClearList, "ClearList", iconSize16)
        AssignBarItemIcon(bbiRunOptimize, "RunOptimizePrimary", iconSize16)
        AssignBarItemIcon(bbiCancelOptimize, "CancelAction", iconSize16)
        AssignBarItemIcon(bbiOpenLastOutputFolder, "OpenFolder", iconSize16)
        AssignBarItemIcon(bbiExit, "Exit", iconSize16)
        AssignBarItemIcon(bbiAdvancedSettings, "Settings", iconSize16)
        AssignBarItemIcon(bbiAdvancedSettingsToolbar, "Settings", iconSize16)
        AssignBarItemIcon(bbiOnlineManual, "Manual", iconSize16)
        AssignBarItemIcon(bbiOnlineManualToolbar, "Manual", iconSize16)
        AssignBarItemIcon(bbiCheckUpdate, "CheckUpdate", iconSize16)
        AssignBarItemIcon(bbiCheckUpdateToolbar, "CheckUpdate", iconSize16)
        AssignBarItemIcon(bbiOpenDalrilinSite, "Globe", iconSize16)
        AssignBarItemIcon(bbiAbout, "About", iconSize16)

        AssignBarItemIcon(bbiCtxOpenSourceImage, "OpenImage", iconSize16)
        AssignBarItemIcon(bbiCtxOpenOutputImage, "OpenImage", iconSize16)
        AssignBarItemIcon(bbiCtxShowMetadataDetail, "MetadataInfo", iconSize16)
        AssignBarItemIcon(bbiCtxOpenSourceFolder, "OpenFolder", iconSize16)
        AssignBarItemIcon(bbiCtxOpenOutputFolder, "OpenFolder", iconSize16)
        AssignBarItemIcon(bbiCtxCopySourcePath, "Copy", iconSize16)
        AssignBarItemIcon(bbiCtxCopyGpsCoords, "GpsCopy", iconSize16)
        AssignBarItemIcon(bbiCtxOpenGpsMap, "GpsMap", iconSize16)

        ' The drop-area picture takes its icon without a size or colour override.
        picDropIcon.SvgImage = SvgIconHelper.GetIcon("DropUpload")

        btnOpenOutputFolder.ImageOptions.SvgImage = SvgIconHelper.GetIcon("OpenFolder")
        btnOpenOutputFolder.ImageOptions.SvgImageSize = overlayIconSize18
        btnOpenOutputFolder.ImageOptions.SvgImageColorizationMode =
            DevExpress.Utils.SvgImageColorizationMode.None
    End Sub

    ''' <summary>
    ''' Colorization is set to None so the icon keeps its own colours and is not tinted by the skin.
    ''' </summary>
    Private Shared Sub AssignBarItemIcon(item As DevExpress.XtraBars.BarItem, iconKey As String, iconSize As Size)
        item.ImageOptions.SvgImage = SvgIconHelper.GetIcon(iconKey)
        item.ImageOptions.SvgImageSize = iconSize
        item.ImageOptions.SvgImageColorizationMode =
            DevExpress.Utils.SvgImageColorizationMode.None
    End Sub

#End Region

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Bounds are restored first, so the pane width checked below is measured on the restored
        ' window size.
        FormLocationHelper.RestoreMainFormBounds(Me)

        '----------------------------------------------------------------------------------------------------
        '#### 左ペイン幅の物理ピクセルを導出 ###############################################################
        '----------------------------------------------------------------------------------------------------
        ApplyLeftPaneDpiConstraints()

        ' The engine is checked before settings and row states are refreshed, so those updates see
        ' the result of the check.
        VerifyMagickEngineOnStartup()

        SyncSettingsControlState()
        UpdateQualityLabel()
        UpdateEmptyOverlayAndHeader()
        UpdateRowActionStates()
        CenterDropOverlay()
    End Sub

#Region "左ペインDPI対応（Minimum<=規定値/Maximum>=規定値 境界制約）"

    '----------------------------------------------------------------------------------------------------
    '#### DPIスケール係数の取得 ##########################################################################
    '----------------------------------------------------------------------------------------------------
    Private Function GetDpiScaleFactor() As Double
        ' A DPI of zero or less falls back to 96, giving scale 1.0; for example, 120 DPI gives
        ' 1.25.
        Dim deviceDpi As Integer = Me.DeviceDpi
        If deviceDpi <= 0 Then
            deviceDpi = 96
        End If

        Return deviceDpi / 96.0
    End Function

    '----------------------------------------------------------------------------------------------------
    '#### 左ペイン幅のDPI制約を適用 ######################################################################
    '----------------------------------------------------------------------------------------------------
    ' 論理値に dpiScale を掛けて物理ピクセルの上限幅・規定幅を求め、Panel1 に適用する。
    '----------------------------------------------------------------------------------------------------
    Private Sub ApplyLeftPaneDpiConstraints()
        Dim dpiScale As Double = GetDpiScaleFactor()

        ' CInt rounds half to even, so at 1.25 the minimum of 230 gives 287.5, which becomes 288,
        ' while 260 and 240 become 325 and 300.
        Dim minWidthPx As Integer = CInt(LeftPaneLogicalMinWidth * dpiScale)
        Dim maxWidthPx As Integer = CInt(LeftPaneLogicalMaxWidth * dpiScale)
        Dim defaultWidthPx As Integer = CInt(LeftPaneLogicalWidth * dpiScale)

        ' Set before any splitter change, so the position-changed handler ignores the moves below.
        _isAdjustingSplitter = True
        Try
            ' Fixing Panel1 makes the right pane take up form resizes, so the left pane keeps its
            ' width.
            splitMain.FixedPanel = DevExpress.XtraEditors.SplitFixedPanel.Panel1

            ' ペイン自体には幅上限を持たせず、Panel1 側に上限を設定する。
            pnlLeftSettings.MaximumSize = Size.Empty
            ' A height of zero leaves the height unbounded and only caps the width.
            splitMain.Panel1.MaximumSize = New Size(maxWidthPx, 0)
            splitMain.Panel1.MinSize = minWidthPx

            ' The 96-DPI value is set first; the check below scales it when the resulting pane
            ' width is not the DPI-scaled default.
            splitMain.SplitterPosition = LeftPaneLogicalWidth

            ' 実幅が規定幅から 2px を超えてずれている場合は、実幅に対する比率で SplitterPosition を補正する。
            If splitMain.Panel1.Width > 0 AndAlso Math.Abs(splitMain.Panel1.Width - defaultWidthPx) > 2 Then
                ' Example at scale 1.5: the default is 360; if the pane came out at 240, the ratio
                ' 1.5 turns position 240 into 360. A gap of 2 pixels or less is left alone to
                ' absorb rounding.
                Dim fittedRatio As Double = defaultWidthPx / splitMain.Panel1.Width
                splitMain.SplitterPosition = CInt(splitMain.SplitterPosition * fittedRatio)
            End If
        Finally
            ' Reset in Finally so an exception cannot leave drag clamping turned off for good.
            _isAdjustingSplitter = False
        End Try
    End Sub

    '----------------------------------------------------------------------------------------------------
    '#### splitMain.SplitterPositionChanged 処理 ######################################################
    '----------------------------------------------------------------------------------------------------
    ' ユーザードラッグによる幅変更時に、上下限を再度クランプする。
    '----------------------------------------------------------------------------------------------------
    Private Sub splitMain_SplitterPositionChanged(sender As System.Object, e As System.EventArgs) Handles splitMain.SplitterPositionChanged
        ' Skips moves made by this form's own code; otherwise each corrective set below would run
        ' this handler again.
        If _isAdjustingSplitter Then
            Exit Sub
        End If

        Dim dpiScale As Double = GetDpiScaleFactor()
        Dim minWidthPx As Integer = CInt(LeftPaneLogicalMinWidth * dpiScale)
        Dim maxWidthPx As Integer = CInt(LeftPaneLogicalMaxWidth * dpiScale)

        Dim currentWidth As Integer = splitMain.Panel1.Width
        ' A zero width happens before layout; exiting here also keeps the divisions below from
        ' dividing by zero.
        If currentWidth <= 0 Then
            Exit Sub
        End If

        If currentWidth > maxWidthPx Then
            _isAdjustingSplitter = True
            Try
                ' Scales the position by the ratio of the limit to the actual width; for example,
                ' a width of 420 at scale 1.0 gives position × 260 / 420, bringing the pane back
                ' to 260.
                splitMain.SplitterPosition = CInt(splitMain.SplitterPosition * maxWidthPx / currentWidth)
            Finally
                _isAdjustingSplitter = False
            End Try
        ElseIf currentWidth < minWidthPx Then
            _isAdjustingSplitter = True
            Try
                ' Same ratio scaling upward; for example, a width of 200 at scale 1.0 gives
                ' position × 230 / 200, bringing the pane back to 230.
                splitMain.SplitterPosition = CInt(splitMain.SplitterPosition * minWidthPx / currentWidth)
            Finally
                _isAdjustingSplitter = False
            End Try
        End If
    End Sub

#End Region

End Class
