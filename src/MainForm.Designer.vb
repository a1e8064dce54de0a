Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout

Partial Public Class MainForm
    Inherits XtraForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.barManager = New DevExpress.XtraBars.BarManager(Me.components)
        Me.barMainMenu = New DevExpress.XtraBars.Bar()
        Me.bsiFile = New DevExpress.XtraBars.BarSubItem()
        Me.bbiAddFiles = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiAddFolder = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiOpenLastOutputFolder = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiExit = New DevExpress.XtraBars.BarButtonItem()
        Me.bsiEdit = New DevExpress.XtraBars.BarSubItem()
        Me.bbiCtxOpenSourceImage = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiCtxOpenOutputImage = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiCtxShowMetadataDetail = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiCtxOpenSourceFolder = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiCtxOpenOutputFolder = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiCtxCopySourcePath = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiCtxCopyGpsCoords = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiCtxOpenGpsMap = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiRemoveSelected = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiClearList = New DevExpress.XtraBars.BarButtonItem()
        Me.bsiRun = New DevExpress.XtraBars.BarSubItem()
        Me.bbiRunOptimize = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiCancelOptimize = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiAdvancedSettings = New DevExpress.XtraBars.BarButtonItem()
        Me.bsiHelp = New DevExpress.XtraBars.BarSubItem()
        Me.bbiOnlineManual = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiCheckUpdate = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiOpenDalrilinSite = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiAbout = New DevExpress.XtraBars.BarButtonItem()
        Me.barToolbarInput = New DevExpress.XtraBars.Bar()
        Me.bbiAdvancedSettingsToolbar = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiOnlineManualToolbar = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiCheckUpdateToolbar = New DevExpress.XtraBars.BarButtonItem()
        Me.barToolbarAction = New DevExpress.XtraBars.Bar()
        Me.barStatus = New DevExpress.XtraBars.Bar()
        Me.bsiStatusMessage = New DevExpress.XtraBars.BarStaticItem()
        Me.beiProgress = New DevExpress.XtraBars.BarEditItem()
        Me.repProgressBar = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
        Me.bbiDalrilinCredit = New DevExpress.XtraBars.BarButtonItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.popupGridMenu = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.splitMain = New DevExpress.XtraEditors.SplitContainerControl()
        Me.pnlLeftSettings = New DevExpress.XtraEditors.PanelControl()
        Me.layoutSettings = New DevExpress.XtraLayout.LayoutControl()
        Me.cboOutputFormat = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblFormatHint = New DevExpress.XtraEditors.LabelControl()
        Me.lblQualityCaption = New DevExpress.XtraEditors.LabelControl()
        Me.trkQuality = New DevExpress.XtraEditors.TrackBarControl()
        Me.cboResizePreset = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.spnCustomWidth = New DevExpress.XtraEditors.SpinEdit()
        Me.lcgRoot = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.lcgFormat = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.lciOutputFormat = New DevExpress.XtraLayout.LayoutControlItem()
        Me.lciFormatHint = New DevExpress.XtraLayout.LayoutControlItem()
        Me.lciQualityCaption = New DevExpress.XtraLayout.LayoutControlItem()
        Me.lciQualityTrack = New DevExpress.XtraLayout.LayoutControlItem()
        Me.lcgResize = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.lciResizePreset = New DevExpress.XtraLayout.LayoutControlItem()
        Me.lciCustomWidth = New DevExpress.XtraLayout.LayoutControlItem()
        Me.esiBottomFiller = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.pnlRightMain = New DevExpress.XtraEditors.PanelControl()
        Me.pnlRightHeader = New DevExpress.XtraEditors.PanelControl()
        Me.lblHeaderCount = New DevExpress.XtraEditors.LabelControl()
        Me.lblHeaderSep = New DevExpress.XtraEditors.LabelControl()
        Me.lblHeaderGpsAlert = New DevExpress.XtraEditors.LabelControl()
        Me.pnlHeaderSpacer = New DevExpress.XtraEditors.PanelControl()
        Me.pnlGridContainer = New DevExpress.XtraEditors.PanelControl()
        Me.pnlDropOverlay = New DevExpress.XtraEditors.PanelControl()
        Me.picDropIcon = New DevExpress.XtraEditors.PictureEdit()
        Me.lblDropTitle = New DevExpress.XtraEditors.LabelControl()
        Me.lblDropSub = New DevExpress.XtraEditors.LabelControl()
        Me.grdImages = New DevExpress.XtraGrid.GridControl()
        Me.gvImages = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colFileName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colResolution = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colOriginalSize = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colPrivacyBadge = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCameraModel = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colOptimizedSize = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colReductionRate = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colStatus = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.pnlSummaryCard = New DevExpress.XtraEditors.PanelControl()
        Me.pnlSummaryAccentBar = New DevExpress.XtraEditors.PanelControl()
        Me.btnOpenOutputFolder = New DevExpress.XtraEditors.SimpleButton()
        Me.lblSummaryDetail = New DevExpress.XtraEditors.LabelControl()
        Me.lblSummaryHeadline = New DevExpress.XtraEditors.LabelControl()
        Me.lblSummaryCaption = New DevExpress.XtraEditors.LabelControl()
        CType(Me.barManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.repProgressBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.popupGridMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.SuspendLayout()
        CType(Me.pnlLeftSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLeftSettings.SuspendLayout()
        CType(Me.layoutSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.layoutSettings.SuspendLayout()
        CType(Me.cboOutputFormat.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkQuality, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkQuality.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboResizePreset.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spnCustomWidth.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lcgRoot, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lcgFormat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciOutputFormat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciFormatHint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciQualityCaption, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciQualityTrack, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lcgResize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciResizePreset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciCustomWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.esiBottomFiller, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlRightMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRightMain.SuspendLayout()
        CType(Me.pnlRightHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRightHeader.SuspendLayout()
        CType(Me.pnlHeaderSpacer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlGridContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlGridContainer.SuspendLayout()
        CType(Me.pnlDropOverlay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDropOverlay.SuspendLayout()
        CType(Me.picDropIcon.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdImages, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvImages, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlSummaryCard, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSummaryCard.SuspendLayout()
        CType(Me.pnlSummaryAccentBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'barManager
        '
        Me.barManager.AllowCustomization = False
        Me.barManager.AllowQuickCustomization = False
        Me.barManager.AllowShowToolbarsPopup = False
        Me.barManager.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.barMainMenu, Me.barToolbarInput, Me.barToolbarAction, Me.barStatus})
        Me.barManager.DockControls.Add(Me.barDockControlTop)
        Me.barManager.DockControls.Add(Me.barDockControlBottom)
        Me.barManager.DockControls.Add(Me.barDockControlLeft)
        Me.barManager.DockControls.Add(Me.barDockControlRight)
        Me.barManager.Form = Me
        Me.barManager.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bsiFile, Me.bsiEdit, Me.bsiRun, Me.bsiHelp, Me.bbiAddFiles, Me.bbiAddFolder, Me.bbiOpenLastOutputFolder, Me.bbiExit, Me.bbiRemoveSelected, Me.bbiClearList, Me.bbiRunOptimize, Me.bbiCancelOptimize, Me.bbiAdvancedSettings, Me.bbiOnlineManual, Me.bbiCheckUpdate, Me.bbiOpenDalrilinSite, Me.bbiAbout, Me.bbiAdvancedSettingsToolbar, Me.bbiOnlineManualToolbar, Me.bbiCheckUpdateToolbar, Me.bsiStatusMessage, Me.beiProgress, Me.bbiDalrilinCredit, Me.bbiCtxOpenSourceImage, Me.bbiCtxOpenOutputImage, Me.bbiCtxShowMetadataDetail, Me.bbiCtxOpenSourceFolder, Me.bbiCtxOpenOutputFolder, Me.bbiCtxCopySourcePath, Me.bbiCtxCopyGpsCoords, Me.bbiCtxOpenGpsMap})
        Me.barManager.MainMenu = Me.barMainMenu
        Me.barManager.MaxItemId = 31
        Me.barManager.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.repProgressBar})
        Me.barManager.ShowScreenTipsInToolbars = True
        Me.barManager.StatusBar = Me.barStatus
        '
        'barMainMenu
        '
        Me.barMainMenu.BarName = "MainMenu"
        Me.barMainMenu.DockCol = 0
        Me.barMainMenu.DockRow = 0
        Me.barMainMenu.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.barMainMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bsiFile), New DevExpress.XtraBars.LinkPersistInfo(Me.bsiEdit), New DevExpress.XtraBars.LinkPersistInfo(Me.bsiRun), New DevExpress.XtraBars.LinkPersistInfo(Me.bsiHelp)})
        Me.barMainMenu.OptionsBar.AllowQuickCustomization = False
        Me.barMainMenu.OptionsBar.DrawDragBorder = False
        Me.barMainMenu.OptionsBar.MultiLine = False
        Me.barMainMenu.OptionsBar.UseWholeRow = True
        Me.barMainMenu.Text = "メインメニュー"
        '
        'barToolbarInput
        '
        Me.barToolbarInput.BarName = "ToolbarInput"
        Me.barToolbarInput.DockCol = 0
        Me.barToolbarInput.DockRow = 1
        Me.barToolbarInput.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.barToolbarInput.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAddFiles), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAddFolder), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiRemoveSelected, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiClearList), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAdvancedSettingsToolbar), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiOnlineManualToolbar), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiCheckUpdateToolbar)})
        Me.barToolbarInput.OptionsBar.AllowQuickCustomization = False
        Me.barToolbarInput.OptionsBar.DrawDragBorder = False
        Me.barToolbarInput.OptionsBar.MultiLine = False
        Me.barToolbarInput.OptionsBar.UseWholeRow = True
        Me.barToolbarInput.Text = "素材追加・管理"
        '
        'barToolbarAction
        '
        Me.barToolbarAction.BarName = "ToolbarAction"
        Me.barToolbarAction.DockCol = 0
        Me.barToolbarAction.DockRow = 2
        Me.barToolbarAction.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.barToolbarAction.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiRunOptimize), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiCancelOptimize), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiOpenLastOutputFolder, True)})
        Me.barToolbarAction.OptionsBar.AllowQuickCustomization = False
        Me.barToolbarAction.OptionsBar.DrawDragBorder = False
        Me.barToolbarAction.OptionsBar.MultiLine = False
        Me.barToolbarAction.OptionsBar.UseWholeRow = True
        Me.barToolbarAction.Text = "処理実行・出力"
        '
        'barStatus
        '
        Me.barStatus.BarName = "StatusBar"
        Me.barStatus.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.barStatus.DockCol = 0
        Me.barStatus.DockRow = 0
        Me.barStatus.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.barStatus.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bsiStatusMessage), New DevExpress.XtraBars.LinkPersistInfo(Me.beiProgress, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiDalrilinCredit)})
        Me.barStatus.OptionsBar.AllowQuickCustomization = False
        Me.barStatus.OptionsBar.DrawDragBorder = False
        Me.barStatus.OptionsBar.UseWholeRow = True
        Me.barStatus.Text = "ステータスバー"
        '
        'bsiFile
        '
        Me.bsiFile.Caption = "ファイル(&F)"
        Me.bsiFile.Id = 0
        Me.bsiFile.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAddFiles), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAddFolder), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiOpenLastOutputFolder, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiExit, True)})
        Me.bsiFile.Name = "bsiFile"
        '
        'bsiEdit
        '
        Me.bsiEdit.Caption = "編集(&E)"
        Me.bsiEdit.Id = 1
        Me.bsiEdit.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiCtxOpenSourceImage), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiCtxOpenOutputImage), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiCtxShowMetadataDetail), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiCtxCopySourcePath, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiCtxCopyGpsCoords), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiCtxOpenGpsMap), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiRemoveSelected, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiClearList)})
        Me.bsiEdit.Name = "bsiEdit"
        '
        'bsiRun
        '
        Me.bsiRun.Caption = "実行(&R)"
        Me.bsiRun.Id = 2
        Me.bsiRun.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiRunOptimize), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiCancelOptimize), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAdvancedSettings, True)})
        Me.bsiRun.Name = "bsiRun"
        '
        'bsiHelp
        '
        Me.bsiHelp.Caption = "ヘルプ(&H)"
        Me.bsiHelp.Id = 3
        Me.bsiHelp.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiOnlineManual), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiCheckUpdate), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiOpenDalrilinSite), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAbout, True)})
        Me.bsiHelp.Name = "bsiHelp"
        '
        'bbiAddFiles
        '
        Me.bbiAddFiles.Caption = "画像を追加"
        Me.bbiAddFiles.Hint = "軽量化・GPSチェックする画像ファイルを選択します（Ctrl+O）"
        Me.bbiAddFiles.Id = 4
        Me.bbiAddFiles.ItemShortcut = New DevExpress.XtraBars.BarShortcut(System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O)
        Me.bbiAddFiles.Name = "bbiAddFiles"
        Me.bbiAddFiles.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bbiAddFolder
        '
        Me.bbiAddFolder.Caption = "フォルダを追加"
        Me.bbiAddFolder.Hint = "フォルダ内の画像を一括で読み込みます（Ctrl+Shift+O）"
        Me.bbiAddFolder.Id = 5
        Me.bbiAddFolder.ItemShortcut = New DevExpress.XtraBars.BarShortcut(CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys))
        Me.bbiAddFolder.Name = "bbiAddFolder"
        Me.bbiAddFolder.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bbiOpenLastOutputFolder
        '
        Me.bbiOpenLastOutputFolder.Caption = "出力フォルダを開く"
        Me.bbiOpenLastOutputFolder.Enabled = False
        Me.bbiOpenLastOutputFolder.Hint = "直近の変換出力先フォルダをエクスプローラーで開きます"
        Me.bbiOpenLastOutputFolder.Id = 6
        Me.bbiOpenLastOutputFolder.Name = "bbiOpenLastOutputFolder"
        Me.bbiOpenLastOutputFolder.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bbiExit
        '
        Me.bbiExit.Caption = "終了(&X)"
        Me.bbiExit.Id = 7
        Me.bbiExit.Name = "bbiExit"
        '
        'bbiRemoveSelected
        '
        Me.bbiRemoveSelected.Caption = "選択削除"
        Me.bbiRemoveSelected.Enabled = False
        Me.bbiRemoveSelected.Hint = "一覧で選択している画像を削除します（元ファイルは削除されません）"
        Me.bbiRemoveSelected.Id = 8
        Me.bbiRemoveSelected.Name = "bbiRemoveSelected"
        Me.bbiRemoveSelected.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bbiClearList
        '
        Me.bbiClearList.Caption = "クリア"
        Me.bbiClearList.Enabled = False
        Me.bbiClearList.Hint = "一覧の画像をすべてクリアします（元ファイルは削除されません）"
        Me.bbiClearList.Id = 9
        Me.bbiClearList.Name = "bbiClearList"
        Me.bbiClearList.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bbiRunOptimize
        '
        Me.bbiRunOptimize.Caption = "一括軽量化を実行"
        Me.bbiRunOptimize.Enabled = False
        Me.bbiRunOptimize.Hint = "一覧の画像を現在の設定で一括軽量化・メタデータ削除します（F5）"
        Me.bbiRunOptimize.Id = 10
        Me.bbiRunOptimize.ItemAppearance.Hovered.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.bbiRunOptimize.ItemAppearance.Hovered.ForeColor = System.Drawing.Color.FromArgb(CType(CType(29, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.bbiRunOptimize.ItemAppearance.Hovered.Options.UseFont = True
        Me.bbiRunOptimize.ItemAppearance.Hovered.Options.UseForeColor = True
        Me.bbiRunOptimize.ItemAppearance.Normal.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.bbiRunOptimize.ItemAppearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(43, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.bbiRunOptimize.ItemAppearance.Normal.Options.UseFont = True
        Me.bbiRunOptimize.ItemAppearance.Normal.Options.UseForeColor = False
        Me.bbiRunOptimize.ItemShortcut = New DevExpress.XtraBars.BarShortcut(System.Windows.Forms.Keys.F5)
        Me.bbiRunOptimize.Name = "bbiRunOptimize"
        Me.bbiRunOptimize.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bbiCancelOptimize
        '
        Me.bbiCancelOptimize.Caption = "キャンセル"
        Me.bbiCancelOptimize.Enabled = False
        Me.bbiCancelOptimize.Hint = "実行中の処理を中断します"
        Me.bbiCancelOptimize.Id = 11
        Me.bbiCancelOptimize.Name = "bbiCancelOptimize"
        Me.bbiCancelOptimize.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bbiCheckUpdate
        '
        Me.bbiCheckUpdate.Caption = "最新版を確認"
        Me.bbiCheckUpdate.Hint = "配布ページ（https://dalrilin2-web.example/freesoft/）をブラウザで開きます"
        Me.bbiCheckUpdate.Id = 12
        Me.bbiCheckUpdate.Name = "bbiCheckUpdate"
        '
        'bbiOpenDalrilinSite
        '
        Me.bbiOpenDalrilinSite.Caption = "DALRILIN2公式サイトを開く"
        Me.bbiOpenDalrilinSite.Hint = "クリックしてSIRIUS2公式サイトを開く"
        Me.bbiOpenDalrilinSite.Id = 13
        Me.bbiOpenDalrilinSite.Name = "bbiOpenDalrilinSite"
        '
        'bbiAbout
        '
        Me.bbiAbout.Caption = "バージョン情報"
        Me.bbiAbout.Hint = "アプリのバージョン情報とライセンスを表示します"
        Me.bbiAbout.Id = 14
        Me.bbiAbout.Name = "bbiAbout"
        '
        'bbiCheckUpdateToolbar
        '
        Me.bbiCheckUpdateToolbar.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.bbiCheckUpdateToolbar.Caption = "最新版を確認"
        Me.bbiCheckUpdateToolbar.Hint = "配布ページ（https://dalrilin2-web.example/freesoft/）を既定ブラウザで開きます"
        Me.bbiCheckUpdateToolbar.Id = 15
        Me.bbiCheckUpdateToolbar.Name = "bbiCheckUpdateToolbar"
        Me.bbiCheckUpdateToolbar.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bsiStatusMessage
        '
        Me.bsiStatusMessage.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.bsiStatusMessage.Caption = "準備完了：画像またはフォルダをドラッグ＆ドロップしてください"
        Me.bsiStatusMessage.Id = 16
        Me.bsiStatusMessage.ItemAppearance.Normal.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.bsiStatusMessage.ItemAppearance.Normal.Options.UseFont = True
        Me.bsiStatusMessage.Name = "bsiStatusMessage"
        '
        'beiProgress
        '
        Me.beiProgress.CanOpenEdit = False
        Me.beiProgress.Edit = Me.repProgressBar
        Me.beiProgress.EditHeight = 16
        Me.beiProgress.EditValue = 0
        Me.beiProgress.EditWidth = 140
        Me.beiProgress.Id = 17
        Me.beiProgress.Name = "beiProgress"
        '
        'repProgressBar
        '
        Me.repProgressBar.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.0!, System.Drawing.FontStyle.Bold)
        Me.repProgressBar.Appearance.Options.UseFont = True
        Me.repProgressBar.Name = "repProgressBar"
        Me.repProgressBar.PercentView = True
        Me.repProgressBar.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Broken
        Me.repProgressBar.ShowTitle = True
        '
        'bbiDalrilinCredit
        '
        Me.bbiDalrilinCredit.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.bbiDalrilinCredit.Caption = "提供：HP作成ソフト DALRILIN2（https://dalrilin2-web.example/）"
        Me.bbiDalrilinCredit.Hint = "クリックしてSIRIUS2公式サイトを開く"
        Me.bbiDalrilinCredit.Id = 18
        Me.bbiDalrilinCredit.ItemAppearance.Hovered.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Underline)
        Me.bbiDalrilinCredit.ItemAppearance.Hovered.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(138, Byte), Integer))
        Me.bbiDalrilinCredit.ItemAppearance.Hovered.Options.UseFont = True
        Me.bbiDalrilinCredit.ItemAppearance.Hovered.Options.UseForeColor = True
        Me.bbiDalrilinCredit.ItemAppearance.Normal.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Underline)
        Me.bbiDalrilinCredit.ItemAppearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.bbiDalrilinCredit.ItemAppearance.Normal.Options.UseFont = True
        Me.bbiDalrilinCredit.ItemAppearance.Normal.Options.UseForeColor = True
        Me.bbiDalrilinCredit.ItemAppearance.Pressed.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Underline)
        Me.bbiDalrilinCredit.ItemAppearance.Pressed.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(138, Byte), Integer))
        Me.bbiDalrilinCredit.ItemAppearance.Pressed.Options.UseFont = True
        Me.bbiDalrilinCredit.ItemAppearance.Pressed.Options.UseForeColor = True
        Me.bbiDalrilinCredit.Name = "bbiDalrilinCredit"
        Me.bbiDalrilinCredit.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Caption
        '
        'bbiCtxOpenSourceImage
        '
        Me.bbiCtxOpenSourceImage.Caption = "画像を開く"
        Me.bbiCtxOpenSourceImage.Id = 19
        Me.bbiCtxOpenSourceImage.Name = "bbiCtxOpenSourceImage"
        '
        'bbiCtxOpenOutputImage
        '
        Me.bbiCtxOpenOutputImage.Caption = "変換後の画像を開く"
        Me.bbiCtxOpenOutputImage.Id = 20
        Me.bbiCtxOpenOutputImage.Name = "bbiCtxOpenOutputImage"
        '
        'bbiCtxShowMetadataDetail
        '
        Me.bbiCtxShowMetadataDetail.Caption = "メタデータ・GPS詳細を確認..."
        Me.bbiCtxShowMetadataDetail.Id = 21
        Me.bbiCtxShowMetadataDetail.Name = "bbiCtxShowMetadataDetail"
        '
        'bbiCtxOpenSourceFolder
        '
        Me.bbiCtxOpenSourceFolder.Caption = "エクスプローラーで元ファイルの場所を開く"
        Me.bbiCtxOpenSourceFolder.Id = 22
        Me.bbiCtxOpenSourceFolder.Name = "bbiCtxOpenSourceFolder"
        '
        'bbiCtxOpenOutputFolder
        '
        Me.bbiCtxOpenOutputFolder.Caption = "エクスプローラーで変換後ファイルの場所を開く"
        Me.bbiCtxOpenOutputFolder.Id = 23
        Me.bbiCtxOpenOutputFolder.Name = "bbiCtxOpenOutputFolder"
        '
        'bbiCtxCopySourcePath
        '
        Me.bbiCtxCopySourcePath.Caption = "ファイルパスをコピー"
        Me.bbiCtxCopySourcePath.Id = 24
        Me.bbiCtxCopySourcePath.Name = "bbiCtxCopySourcePath"
        '
        'bbiCtxCopyGpsCoords
        '
        Me.bbiCtxCopyGpsCoords.Caption = "GPS座標をコピー"
        Me.bbiCtxCopyGpsCoords.Id = 25
        Me.bbiCtxCopyGpsCoords.Name = "bbiCtxCopyGpsCoords"
        '
        'bbiCtxOpenGpsMap
        '
        Me.bbiCtxOpenGpsMap.Caption = "地図でGPS位置を確認（Googleマップ）"
        Me.bbiCtxOpenGpsMap.Id = 26
        Me.bbiCtxOpenGpsMap.Name = "bbiCtxOpenGpsMap"
        '
        'bbiOnlineManual
        '
        Me.bbiOnlineManual.Caption = "オンラインマニュアルを開く"
        Me.bbiOnlineManual.Hint = "オンラインマニュアル（https://dalrilin2-web.example/help/web-image-privacy.html）をブラウザで開きます"
        Me.bbiOnlineManual.Id = 27
        Me.bbiOnlineManual.Name = "bbiOnlineManual"
        '
        'bbiOnlineManualToolbar
        '
        Me.bbiOnlineManualToolbar.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.bbiOnlineManualToolbar.Caption = "オンラインマニュアル"
        Me.bbiOnlineManualToolbar.Hint = "オンラインマニュアル（https://dalrilin2-web.example/help/web-image-privacy.html）をブラウザで開きます"
        Me.bbiOnlineManualToolbar.Id = 28
        Me.bbiOnlineManualToolbar.Name = "bbiOnlineManualToolbar"
        Me.bbiOnlineManualToolbar.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bbiAdvancedSettings
        '
        Me.bbiAdvancedSettings.Caption = "詳細設定..."
        Me.bbiAdvancedSettings.Hint = "GPS・メタデータ削除、カラープロファイル、保存先フォルダ、拡大防止の詳細を設定します"
        Me.bbiAdvancedSettings.Id = 29
        Me.bbiAdvancedSettings.Name = "bbiAdvancedSettings"
        '
        'bbiAdvancedSettingsToolbar
        '
        Me.bbiAdvancedSettingsToolbar.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.bbiAdvancedSettingsToolbar.Caption = "詳細設定"
        Me.bbiAdvancedSettingsToolbar.Hint = "GPS・メタデータ削除、カラープロファイル、保存先フォルダ、拡大防止の詳細を設定します"
        Me.bbiAdvancedSettingsToolbar.Id = 30
        Me.bbiAdvancedSettingsToolbar.Name = "bbiAdvancedSettingsToolbar"
        Me.bbiAdvancedSettingsToolbar.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.barManager
        Me.barDockControlTop.Size = New System.Drawing.Size(980, 82)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 704)
        Me.barDockControlBottom.Manager = Me.barManager
        Me.barDockControlBottom.Size = New System.Drawing.Size(980, 26)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 82)
        Me.barDockControlLeft.Manager = Me.barManager
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 622)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(980, 82)
        Me.barDockControlRight.Manager = Me.barManager
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 622)
        '
        'popupGridMenu
        '
        Me.popupGridMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiCtxOpenSourceImage), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiCtxOpenOutputImage), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiCtxShowMetadataDetail), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiCtxOpenSourceFolder, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiCtxOpenOutputFolder), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiCtxCopySourcePath, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiCtxCopyGpsCoords), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiCtxOpenGpsMap), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiRemoveSelected, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiClearList)})
        Me.popupGridMenu.Manager = Me.barManager
        Me.popupGridMenu.Name = "popupGridMenu"
        '
        'splitMain
        '
        Me.splitMain.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.FixedPanel = DevExpress.XtraEditors.SplitFixedPanel.Panel1
        Me.splitMain.Location = New System.Drawing.Point(0, 82)
        Me.splitMain.Name = "splitMain"
        Me.splitMain.Panel1.Controls.Add(Me.pnlLeftSettings)
        Me.splitMain.Panel1.MinSize = LeftPaneLogicalMinWidth
        Me.splitMain.Panel1.Text = "設定"
        Me.splitMain.Panel2.Controls.Add(Me.pnlRightMain)
        Me.splitMain.Panel2.MinSize = 520
        Me.splitMain.Panel2.Text = "一覧"
        Me.splitMain.Size = New System.Drawing.Size(980, 622)
        Me.splitMain.SplitterPosition = LeftPaneLogicalWidth
        Me.splitMain.TabIndex = 0
        '
        'pnlLeftSettings
        '
        Me.pnlLeftSettings.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlLeftSettings.Controls.Add(Me.layoutSettings)
        Me.pnlLeftSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLeftSettings.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeftSettings.Name = "pnlLeftSettings"
        Me.pnlLeftSettings.Size = New System.Drawing.Size(LeftPaneLogicalWidth, 622)
        Me.pnlLeftSettings.TabIndex = 0
        '
        'layoutSettings
        '
        Me.layoutSettings.Controls.Add(Me.spnCustomWidth)
        Me.layoutSettings.Controls.Add(Me.cboResizePreset)
        Me.layoutSettings.Controls.Add(Me.trkQuality)
        Me.layoutSettings.Controls.Add(Me.lblQualityCaption)
        Me.layoutSettings.Controls.Add(Me.lblFormatHint)
        Me.layoutSettings.Controls.Add(Me.cboOutputFormat)
        Me.layoutSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.layoutSettings.Location = New System.Drawing.Point(1, 1)
        Me.layoutSettings.Name = "layoutSettings"
        Me.layoutSettings.Root = Me.lcgRoot
        Me.layoutSettings.Size = New System.Drawing.Size(238, 620)
        Me.layoutSettings.TabIndex = 0
        Me.layoutSettings.Text = "設定パネル"
        '
        'cboOutputFormat
        '
        Me.cboOutputFormat.Location = New System.Drawing.Point(18, 38)
        Me.cboOutputFormat.Name = "cboOutputFormat"
        Me.cboOutputFormat.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboOutputFormat.Properties.Items.AddRange(New Object() {"WebP（標準推奨・軽量）", "AVIF（次世代・超軽量）", "JPEG（写真向け標準）", "PNG（透過維持・可逆）", "元の形式（HEIC→JPEG）"})
        Me.cboOutputFormat.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cboOutputFormat.SelectedIndex = 0
        Me.cboOutputFormat.Size = New System.Drawing.Size(202, 24)
        Me.cboOutputFormat.StyleController = Me.layoutSettings
        Me.cboOutputFormat.TabIndex = 0
        '
        'lblFormatHint
        '
        Me.lblFormatHint.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.0!)
        Me.lblFormatHint.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.lblFormatHint.Appearance.Options.UseFont = True
        Me.lblFormatHint.Appearance.Options.UseForeColor = True
        Me.lblFormatHint.Appearance.Options.UseTextOptions = True
        Me.lblFormatHint.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.lblFormatHint.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Default
        Me.lblFormatHint.Location = New System.Drawing.Point(18, 66)
        Me.lblFormatHint.Name = "lblFormatHint"
        Me.lblFormatHint.Size = New System.Drawing.Size(202, 28)
        Me.lblFormatHint.StyleController = Me.layoutSettings
        Me.lblFormatHint.TabIndex = 1
        Me.lblFormatHint.Text = "HP・SNS向けの標準推奨形式です。"
        '
        'lblQualityCaption
        '
        Me.lblQualityCaption.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblQualityCaption.Appearance.Options.UseFont = True
        Me.lblQualityCaption.Location = New System.Drawing.Point(18, 100)
        Me.lblQualityCaption.Name = "lblQualityCaption"
        Me.lblQualityCaption.Size = New System.Drawing.Size(202, 18)
        Me.lblQualityCaption.StyleController = Me.layoutSettings
        Me.lblQualityCaption.TabIndex = 2
        Me.lblQualityCaption.Text = "画質: 80%（標準推奨）"
        '
        'trkQuality
        '
        Me.trkQuality.EditValue = 80
        Me.trkQuality.Location = New System.Drawing.Point(18, 122)
        Me.trkQuality.Name = "trkQuality"
        Me.trkQuality.Properties.AutoSize = False
        Me.trkQuality.Properties.LargeChange = 5
        Me.trkQuality.Properties.Maximum = 95
        Me.trkQuality.Properties.Minimum = 50
        Me.trkQuality.Properties.SmallChange = 1
        Me.trkQuality.Properties.TickFrequency = 5
        Me.trkQuality.Properties.TickStyle = System.Windows.Forms.TickStyle.BottomRight
        Me.trkQuality.Size = New System.Drawing.Size(202, 30)
        Me.trkQuality.StyleController = Me.layoutSettings
        Me.trkQuality.TabIndex = 3
        Me.trkQuality.Value = 80
        '
        'cboResizePreset
        '
        Me.cboResizePreset.Location = New System.Drawing.Point(18, 198)
        Me.cboResizePreset.Name = "cboResizePreset"
        Me.cboResizePreset.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboResizePreset.Properties.Items.AddRange(New Object() {"元のサイズのまま", "横幅 1600px（高画質）", "横幅 1200px（標準推奨）", "横幅 800px（軽量表示）", "任意サイズを指定（px）"})
        Me.cboResizePreset.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cboResizePreset.SelectedIndex = 0
        Me.cboResizePreset.Size = New System.Drawing.Size(202, 24)
        Me.cboResizePreset.StyleController = Me.layoutSettings
        Me.cboResizePreset.TabIndex = 4
        '
        'spnCustomWidth
        '
        Me.spnCustomWidth.EditValue = New Decimal(New Integer() {1200, 0, 0, 0})
        Me.spnCustomWidth.Enabled = False
        Me.spnCustomWidth.Location = New System.Drawing.Point(94, 226)
        Me.spnCustomWidth.Name = "spnCustomWidth"
        Me.spnCustomWidth.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spnCustomWidth.Properties.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.spnCustomWidth.Properties.IsFloatValue = False
        Me.spnCustomWidth.Properties.MaskSettings.Set("mask", "d")
        Me.spnCustomWidth.Properties.MaxValue = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.spnCustomWidth.Properties.MinValue = New Decimal(New Integer() {100, 0, 0, 0})
        Me.spnCustomWidth.Size = New System.Drawing.Size(126, 24)
        Me.spnCustomWidth.StyleController = Me.layoutSettings
        Me.spnCustomWidth.TabIndex = 5
        '
        'lcgRoot
        '
        Me.lcgRoot.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.lcgRoot.GroupBordersVisible = False
        Me.lcgRoot.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.lcgFormat, Me.lcgResize, Me.esiBottomFiller})
        Me.lcgRoot.Name = "lcgRoot"
        Me.lcgRoot.Padding = New DevExpress.XtraLayout.Utils.Padding(8, 8, 8, 8)
        Me.lcgRoot.Size = New System.Drawing.Size(238, 620)
        Me.lcgRoot.TextVisible = False
        '
        'lcgFormat
        '
        Me.lcgFormat.AppearanceGroup.Font = New System.Drawing.Font("Yu Gothic UI", 8.75!, System.Drawing.FontStyle.Bold)
        Me.lcgFormat.AppearanceGroup.Options.UseFont = True
        Me.lcgFormat.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.lciOutputFormat, Me.lciFormatHint, Me.lciQualityCaption, Me.lciQualityTrack})
        Me.lcgFormat.Location = New System.Drawing.Point(0, 0)
        Me.lcgFormat.Name = "lcgFormat"
        Me.lcgFormat.Padding = New DevExpress.XtraLayout.Utils.Padding(6, 6, 6, 6)
        Me.lcgFormat.Size = New System.Drawing.Size(222, 160)
        Me.lcgFormat.Text = "1. 出力形式・画質"
        '
        'lciOutputFormat
        '
        Me.lciOutputFormat.Control = Me.cboOutputFormat
        Me.lciOutputFormat.Location = New System.Drawing.Point(0, 0)
        Me.lciOutputFormat.Name = "lciOutputFormat"
        Me.lciOutputFormat.Size = New System.Drawing.Size(206, 28)
        Me.lciOutputFormat.TextVisible = False
        '
        'lciFormatHint
        '
        Me.lciFormatHint.Control = Me.lblFormatHint
        Me.lciFormatHint.Location = New System.Drawing.Point(0, 28)
        Me.lciFormatHint.Name = "lciFormatHint"
        Me.lciFormatHint.Size = New System.Drawing.Size(206, 32)
        Me.lciFormatHint.TextVisible = False
        '
        'lciQualityCaption
        '
        Me.lciQualityCaption.Control = Me.lblQualityCaption
        Me.lciQualityCaption.Location = New System.Drawing.Point(0, 60)
        Me.lciQualityCaption.Name = "lciQualityCaption"
        Me.lciQualityCaption.Size = New System.Drawing.Size(206, 22)
        Me.lciQualityCaption.TextVisible = False
        '
        'lciQualityTrack
        '
        Me.lciQualityTrack.Control = Me.trkQuality
        Me.lciQualityTrack.Location = New System.Drawing.Point(0, 82)
        Me.lciQualityTrack.MaxSize = New System.Drawing.Size(0, 36)
        Me.lciQualityTrack.MinSize = New System.Drawing.Size(100, 32)
        Me.lciQualityTrack.Name = "lciQualityTrack"
        Me.lciQualityTrack.Size = New System.Drawing.Size(206, 34)
        Me.lciQualityTrack.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.lciQualityTrack.TextVisible = False
        '
        'lcgResize
        '
        Me.lcgResize.AppearanceGroup.Font = New System.Drawing.Font("Yu Gothic UI", 8.75!, System.Drawing.FontStyle.Bold)
        Me.lcgResize.AppearanceGroup.Options.UseFont = True
        Me.lcgResize.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.lciResizePreset, Me.lciCustomWidth})
        Me.lcgResize.Location = New System.Drawing.Point(0, 160)
        Me.lcgResize.Name = "lcgResize"
        Me.lcgResize.Padding = New DevExpress.XtraLayout.Utils.Padding(6, 6, 6, 6)
        Me.lcgResize.Size = New System.Drawing.Size(222, 96)
        Me.lcgResize.Text = "2. リサイズ（縦横比維持）"
        '
        'lciResizePreset
        '
        Me.lciResizePreset.Control = Me.cboResizePreset
        Me.lciResizePreset.Location = New System.Drawing.Point(0, 0)
        Me.lciResizePreset.Name = "lciResizePreset"
        Me.lciResizePreset.Size = New System.Drawing.Size(206, 28)
        Me.lciResizePreset.TextVisible = False
        '
        'lciCustomWidth
        '
        Me.lciCustomWidth.Control = Me.spnCustomWidth
        Me.lciCustomWidth.Location = New System.Drawing.Point(0, 28)
        Me.lciCustomWidth.Name = "lciCustomWidth"
        Me.lciCustomWidth.Size = New System.Drawing.Size(206, 28)
        Me.lciCustomWidth.Text = "横幅（px）"
        Me.lciCustomWidth.TextSize = New System.Drawing.Size(64, 16)
        '
        'esiBottomFiller
        '
        Me.esiBottomFiller.AllowHotTrack = False
        Me.esiBottomFiller.Location = New System.Drawing.Point(0, 256)
        Me.esiBottomFiller.Name = "esiBottomFiller"
        Me.esiBottomFiller.Size = New System.Drawing.Size(222, 348)
        Me.esiBottomFiller.TextSize = New System.Drawing.Size(0, 0)
        '
        'pnlRightMain
        '
        Me.pnlRightMain.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlRightMain.Controls.Add(Me.pnlGridContainer)
        Me.pnlRightMain.Controls.Add(Me.pnlHeaderSpacer)
        Me.pnlRightMain.Controls.Add(Me.pnlRightHeader)
        Me.pnlRightMain.Controls.Add(Me.pnlSummaryCard)
        Me.pnlRightMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRightMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlRightMain.Name = "pnlRightMain"
        Me.pnlRightMain.Padding = New System.Windows.Forms.Padding(8, 8, 8, 8)
        Me.pnlRightMain.Size = New System.Drawing.Size(736, 622)
        Me.pnlRightMain.TabIndex = 1
        '
        'pnlRightHeader
        '
        Me.pnlRightHeader.Controls.Add(Me.lblHeaderGpsAlert)
        Me.pnlRightHeader.Controls.Add(Me.lblHeaderSep)
        Me.pnlRightHeader.Controls.Add(Me.lblHeaderCount)
        Me.pnlRightHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRightHeader.Location = New System.Drawing.Point(8, 8)
        Me.pnlRightHeader.Name = "pnlRightHeader"
        Me.pnlRightHeader.Size = New System.Drawing.Size(720, 34)
        Me.pnlRightHeader.TabIndex = 0
        '
        'lblHeaderCount
        '
        Me.lblHeaderCount.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblHeaderCount.Appearance.Options.UseFont = True
        Me.lblHeaderCount.Location = New System.Drawing.Point(12, 8)
        Me.lblHeaderCount.Name = "lblHeaderCount"
        Me.lblHeaderCount.Size = New System.Drawing.Size(92, 16)
        Me.lblHeaderCount.TabIndex = 1
        Me.lblHeaderCount.Text = "投入画像: 0件"
        '
        'lblHeaderSep
        '
        Me.lblHeaderSep.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!)
        Me.lblHeaderSep.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(148, Byte), Integer), CType(CType(163, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.lblHeaderSep.Appearance.Options.UseFont = True
        Me.lblHeaderSep.Appearance.Options.UseForeColor = True
        Me.lblHeaderSep.Location = New System.Drawing.Point(112, 8)
        Me.lblHeaderSep.Name = "lblHeaderSep"
        Me.lblHeaderSep.Size = New System.Drawing.Size(12, 16)
        Me.lblHeaderSep.TabIndex = 2
        Me.lblHeaderSep.Text = "｜"
        '
        'lblHeaderGpsAlert
        '
        Me.lblHeaderGpsAlert.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblHeaderGpsAlert.Appearance.Options.UseFont = True
        Me.lblHeaderGpsAlert.Appearance.Options.UseTextOptions = True
        Me.lblHeaderGpsAlert.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.lblHeaderGpsAlert.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.lblHeaderGpsAlert.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lblHeaderGpsAlert.Location = New System.Drawing.Point(132, 6)
        Me.lblHeaderGpsAlert.Name = "lblHeaderGpsAlert"
        Me.lblHeaderGpsAlert.Padding = New System.Windows.Forms.Padding(8, 2, 8, 2)
        Me.lblHeaderGpsAlert.Size = New System.Drawing.Size(142, 22)
        Me.lblHeaderGpsAlert.TabIndex = 3
        Me.lblHeaderGpsAlert.Text = "GPS位置情報検出: 0件"
        '
        'pnlHeaderSpacer
        '
        Me.pnlHeaderSpacer.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlHeaderSpacer.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeaderSpacer.Location = New System.Drawing.Point(8, 42)
        Me.pnlHeaderSpacer.Name = "pnlHeaderSpacer"
        Me.pnlHeaderSpacer.Size = New System.Drawing.Size(720, 6)
        Me.pnlHeaderSpacer.TabIndex = 1
        '
        'pnlGridContainer
        '
        Me.pnlGridContainer.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlGridContainer.Controls.Add(Me.pnlDropOverlay)
        Me.pnlGridContainer.Controls.Add(Me.grdImages)
        Me.pnlGridContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGridContainer.Location = New System.Drawing.Point(8, 48)
        Me.pnlGridContainer.Name = "pnlGridContainer"
        Me.pnlGridContainer.Size = New System.Drawing.Size(720, 566)
        Me.pnlGridContainer.TabIndex = 2
        '
        'grdImages
        '
        Me.grdImages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdImages.Location = New System.Drawing.Point(0, 0)
        Me.grdImages.MainView = Me.gvImages
        Me.grdImages.Name = "grdImages"
        Me.grdImages.Size = New System.Drawing.Size(720, 566)
        Me.grdImages.TabIndex = 0
        Me.grdImages.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvImages})
        '
        'gvImages
        '
        Me.gvImages.Appearance.HeaderPanel.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.gvImages.Appearance.HeaderPanel.Options.UseFont = True
        Me.gvImages.Appearance.Row.Font = New System.Drawing.Font("Yu Gothic UI", 8.75!)
        Me.gvImages.Appearance.Row.Options.UseFont = True
        Me.gvImages.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colFileName, Me.colResolution, Me.colOriginalSize, Me.colPrivacyBadge, Me.colCameraModel, Me.colOptimizedSize, Me.colReductionRate, Me.colStatus})
        Me.gvImages.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.gvImages.GridControl = Me.grdImages
        Me.gvImages.Name = "gvImages"
        Me.gvImages.OptionsBehavior.Editable = False
        Me.gvImages.OptionsCustomization.AllowGroup = False
        Me.gvImages.OptionsMenu.EnableColumnMenu = False
        Me.gvImages.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvImages.OptionsSelection.MultiSelect = True
        Me.gvImages.OptionsView.ColumnAutoWidth = True
        Me.gvImages.OptionsView.EnableAppearanceEvenRow = False
        Me.gvImages.OptionsView.ShowGroupPanel = False
        Me.gvImages.OptionsView.ShowIndicator = False
        Me.gvImages.OptionsView.ShowVerticalLines = DevExpress.Utils.DefaultBoolean.[False]
        Me.gvImages.RowHeight = 32
        '
        'colFileName
        '
        Me.colFileName.Caption = "ファイル名"
        Me.colFileName.FieldName = "FileName"
        Me.colFileName.MinWidth = 90
        Me.colFileName.Name = "colFileName"
        Me.colFileName.Visible = True
        Me.colFileName.VisibleIndex = 0
        Me.colFileName.Width = 138
        '
        'colResolution
        '
        Me.colResolution.Caption = "解像度"
        Me.colResolution.FieldName = "ResolutionText"
        Me.colResolution.MinWidth = 66
        Me.colResolution.Name = "colResolution"
        Me.colResolution.Visible = True
        Me.colResolution.VisibleIndex = 1
        Me.colResolution.Width = 76
        '
        'colOriginalSize
        '
        Me.colOriginalSize.AppearanceCell.Options.UseTextOptions = True
        Me.colOriginalSize.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.colOriginalSize.Caption = "元サイズ"
        Me.colOriginalSize.FieldName = "OriginalSizeText"
        Me.colOriginalSize.MinWidth = 60
        Me.colOriginalSize.Name = "colOriginalSize"
        Me.colOriginalSize.Visible = True
        Me.colOriginalSize.VisibleIndex = 2
        Me.colOriginalSize.Width = 68
        '
        'colPrivacyBadge
        '
        Me.colPrivacyBadge.Caption = "GPS・プライバシー診断"
        Me.colPrivacyBadge.FieldName = "PrivacyBadgeText"
        Me.colPrivacyBadge.MinWidth = 136
        Me.colPrivacyBadge.Name = "colPrivacyBadge"
        Me.colPrivacyBadge.Visible = True
        Me.colPrivacyBadge.VisibleIndex = 3
        Me.colPrivacyBadge.Width = 162
        '
        'colCameraModel
        '
        Me.colCameraModel.Caption = "撮影機種"
        Me.colCameraModel.FieldName = "CameraModelDisplay"
        Me.colCameraModel.MinWidth = 68
        Me.colCameraModel.Name = "colCameraModel"
        Me.colCameraModel.Visible = True
        Me.colCameraModel.VisibleIndex = 4
        Me.colCameraModel.Width = 86
        '
        'colOptimizedSize
        '
        Me.colOptimizedSize.AppearanceCell.Options.UseTextOptions = True
        Me.colOptimizedSize.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.colOptimizedSize.Caption = "変換後"
        Me.colOptimizedSize.FieldName = "OptimizedSizeText"
        Me.colOptimizedSize.MinWidth = 56
        Me.colOptimizedSize.Name = "colOptimizedSize"
        Me.colOptimizedSize.Visible = True
        Me.colOptimizedSize.VisibleIndex = 5
        Me.colOptimizedSize.Width = 64
        '
        'colReductionRate
        '
        Me.colReductionRate.AppearanceCell.Font = New System.Drawing.Font("Yu Gothic UI", 8.75!, System.Drawing.FontStyle.Bold)
        Me.colReductionRate.AppearanceCell.Options.UseFont = True
        Me.colReductionRate.AppearanceCell.Options.UseTextOptions = True
        Me.colReductionRate.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.colReductionRate.Caption = "削減率"
        Me.colReductionRate.FieldName = "ReductionRateText"
        Me.colReductionRate.MinWidth = 50
        Me.colReductionRate.Name = "colReductionRate"
        Me.colReductionRate.Visible = True
        Me.colReductionRate.VisibleIndex = 6
        Me.colReductionRate.Width = 56
        '
        'colStatus
        '
        Me.colStatus.Caption = "状態"
        Me.colStatus.FieldName = "StatusText"
        Me.colStatus.MinWidth = 58
        Me.colStatus.Name = "colStatus"
        Me.colStatus.Visible = True
        Me.colStatus.VisibleIndex = 7
        Me.colStatus.Width = 64
        '
        'pnlDropOverlay
        '
        Me.pnlDropOverlay.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pnlDropOverlay.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlDropOverlay.Controls.Add(Me.lblDropSub)
        Me.pnlDropOverlay.Controls.Add(Me.lblDropTitle)
        Me.pnlDropOverlay.Controls.Add(Me.picDropIcon)
        Me.pnlDropOverlay.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlDropOverlay.Location = New System.Drawing.Point(128, 190)
        Me.pnlDropOverlay.Name = "pnlDropOverlay"
        Me.pnlDropOverlay.Size = New System.Drawing.Size(460, 184)
        Me.pnlDropOverlay.TabIndex = 1
        '
        'picDropIcon
        '
        Me.picDropIcon.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picDropIcon.Location = New System.Drawing.Point(206, 18)
        Me.picDropIcon.Name = "picDropIcon"
        Me.picDropIcon.Properties.AllowFocused = False
        Me.picDropIcon.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.picDropIcon.Properties.Appearance.Options.UseBackColor = True
        Me.picDropIcon.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.picDropIcon.Properties.ReadOnly = True
        Me.picDropIcon.Properties.ShowMenu = False
        Me.picDropIcon.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.picDropIcon.Size = New System.Drawing.Size(48, 44)
        Me.picDropIcon.TabIndex = 0
        Me.picDropIcon.TabStop = False
        '
        'lblDropTitle
        '
        Me.lblDropTitle.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 11.25!, System.Drawing.FontStyle.Bold)
        Me.lblDropTitle.Appearance.Options.UseFont = True
        Me.lblDropTitle.Appearance.Options.UseTextOptions = True
        Me.lblDropTitle.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.lblDropTitle.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblDropTitle.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblDropTitle.Location = New System.Drawing.Point(12, 70)
        Me.lblDropTitle.Name = "lblDropTitle"
        Me.lblDropTitle.Size = New System.Drawing.Size(436, 26)
        Me.lblDropTitle.TabIndex = 1
        Me.lblDropTitle.Text = "ここに画像ファイル または フォルダをドラッグ＆ドロップ"
        '
        'lblDropSub
        '
        Me.lblDropSub.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.75!)
        Me.lblDropSub.Appearance.Options.UseFont = True
        Me.lblDropSub.Appearance.Options.UseTextOptions = True
        Me.lblDropSub.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.lblDropSub.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.lblDropSub.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblDropSub.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblDropSub.Location = New System.Drawing.Point(20, 102)
        Me.lblDropSub.Name = "lblDropSub"
        Me.lblDropSub.Size = New System.Drawing.Size(420, 62)
        Me.lblDropSub.TabIndex = 2
        Me.lblDropSub.Text = "JPG / PNG / WebP / HEIC / BMP に対応（クリックしてファイル選択も可）" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "投入と同時に GPS位置情報・撮影" &
    "機種・EXIF を自動診断し、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "行ダブルクリック／右クリックでメタデータ詳細を確認でき" &
    "ます。"
        '
        'pnlSummaryCard
        '
        Me.pnlSummaryCard.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.pnlSummaryCard.Appearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.pnlSummaryCard.Appearance.Options.UseBackColor = True
        Me.pnlSummaryCard.Appearance.Options.UseBorderColor = True
        Me.pnlSummaryCard.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.pnlSummaryCard.Controls.Add(Me.btnOpenOutputFolder)
        Me.pnlSummaryCard.Controls.Add(Me.lblSummaryDetail)
        Me.pnlSummaryCard.Controls.Add(Me.lblSummaryHeadline)
        Me.pnlSummaryCard.Controls.Add(Me.lblSummaryCaption)
        Me.pnlSummaryCard.Controls.Add(Me.pnlSummaryAccentBar)
        Me.pnlSummaryCard.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSummaryCard.Location = New System.Drawing.Point(10, 536)
        Me.pnlSummaryCard.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.pnlSummaryCard.LookAndFeel.UseDefaultLookAndFeel = False
        Me.pnlSummaryCard.Name = "pnlSummaryCard"
        Me.pnlSummaryCard.Size = New System.Drawing.Size(716, 78)
        Me.pnlSummaryCard.TabIndex = 3
        Me.pnlSummaryCard.Visible = False
        '
        'pnlSummaryAccentBar
        '
        Me.pnlSummaryAccentBar.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(13, Byte), Integer), CType(CType(148, Byte), Integer), CType(CType(136, Byte), Integer))
        Me.pnlSummaryAccentBar.Appearance.Options.UseBackColor = True
        Me.pnlSummaryAccentBar.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlSummaryAccentBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSummaryAccentBar.Location = New System.Drawing.Point(1, 1)
        Me.pnlSummaryAccentBar.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.pnlSummaryAccentBar.LookAndFeel.UseDefaultLookAndFeel = False
        Me.pnlSummaryAccentBar.Name = "pnlSummaryAccentBar"
        Me.pnlSummaryAccentBar.Size = New System.Drawing.Size(5, 76)
        Me.pnlSummaryAccentBar.TabIndex = 0
        '
        'lblSummaryCaption
        '
        Me.lblSummaryCaption.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblSummaryCaption.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(118, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblSummaryCaption.Appearance.Options.UseFont = True
        Me.lblSummaryCaption.Appearance.Options.UseForeColor = True
        Me.lblSummaryCaption.Location = New System.Drawing.Point(16, 6)
        Me.lblSummaryCaption.Name = "lblSummaryCaption"
        Me.lblSummaryCaption.Size = New System.Drawing.Size(350, 15)
        Me.lblSummaryCaption.TabIndex = 1
        Me.lblSummaryCaption.Text = "一括軽量化が完了しました（元ファイルは上書きせず保持しています）"
        '
        'lblSummaryHeadline
        '
        Me.lblSummaryHeadline.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSummaryHeadline.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblSummaryHeadline.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.lblSummaryHeadline.Appearance.Options.UseFont = True
        Me.lblSummaryHeadline.Appearance.Options.UseForeColor = True
        Me.lblSummaryHeadline.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblSummaryHeadline.Location = New System.Drawing.Point(16, 24)
        Me.lblSummaryHeadline.Name = "lblSummaryHeadline"
        Me.lblSummaryHeadline.Size = New System.Drawing.Size(520, 26)
        Me.lblSummaryHeadline.TabIndex = 2
        Me.lblSummaryHeadline.Text = "0 B → 0 B（0.0% 軽量化）・GPS削除 0件"
        '
        'lblSummaryDetail
        '
        Me.lblSummaryDetail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSummaryDetail.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.lblSummaryDetail.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.lblSummaryDetail.Appearance.Options.UseFont = True
        Me.lblSummaryDetail.Appearance.Options.UseForeColor = True
        Me.lblSummaryDetail.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblSummaryDetail.Location = New System.Drawing.Point(16, 52)
        Me.lblSummaryDetail.Name = "lblSummaryDetail"
        Me.lblSummaryDetail.Size = New System.Drawing.Size(520, 18)
        Me.lblSummaryDetail.TabIndex = 3
        Me.lblSummaryDetail.Text = "成功 0件 / 失敗 0件"
        '
        'btnOpenOutputFolder
        '
        Me.btnOpenOutputFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpenOutputFolder.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.75!, System.Drawing.FontStyle.Bold)
        Me.btnOpenOutputFolder.Appearance.Options.UseFont = True
        Me.btnOpenOutputFolder.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOpenOutputFolder.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter
        Me.btnOpenOutputFolder.ImageOptions.ImageToTextIndent = 6
        Me.btnOpenOutputFolder.Location = New System.Drawing.Point(546, 18)
        Me.btnOpenOutputFolder.Name = "btnOpenOutputFolder"
        Me.btnOpenOutputFolder.Size = New System.Drawing.Size(156, 40)
        Me.btnOpenOutputFolder.TabIndex = 4
        Me.btnOpenOutputFolder.Text = "出力フォルダを開く"
        '
        'MainForm
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(980, 730)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.MinimumSize = New System.Drawing.Size(860, 640)
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WebP/AVIF画像軽量化＆GPS住所削除ツール by DALRILIN2"
        CType(Me.barManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.repProgressBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.popupGridMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        CType(Me.pnlLeftSettings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLeftSettings.ResumeLayout(False)
        CType(Me.layoutSettings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.layoutSettings.ResumeLayout(False)
        CType(Me.cboOutputFormat.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkQuality.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkQuality, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboResizePreset.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spnCustomWidth.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lcgRoot, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lcgFormat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciOutputFormat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciFormatHint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciQualityCaption, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciQualityTrack, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lcgResize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciResizePreset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciCustomWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.esiBottomFiller, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlRightMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRightMain.ResumeLayout(False)
        CType(Me.pnlRightHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRightHeader.ResumeLayout(False)
        Me.pnlRightHeader.PerformLayout()
        CType(Me.pnlHeaderSpacer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlGridContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlGridContainer.ResumeLayout(False)
        CType(Me.pnlDropOverlay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDropOverlay.ResumeLayout(False)
        CType(Me.picDropIcon.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdImages, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvImages, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlSummaryCard, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSummaryCard.ResumeLayout(False)
        Me.pnlSummaryCard.PerformLayout()
        CType(Me.pnlSummaryAccentBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
