Partial Class MainForm
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents barManager As DevExpress.XtraBars.BarManager
    Friend WithEvents barMainMenu As DevExpress.XtraBars.Bar
    Friend WithEvents barToolbarInput As DevExpress.XtraBars.Bar
    Friend WithEvents barToolbarAction As DevExpress.XtraBars.Bar
    Friend WithEvents barStatus As DevExpress.XtraBars.Bar
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents popupGridMenu As DevExpress.XtraBars.PopupMenu
    Friend WithEvents bsiFile As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bsiEdit As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bsiRun As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bsiHelp As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bbiAddFiles As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiAddFolder As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiOpenLastOutputFolder As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiExit As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiRemoveSelected As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiClearList As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiRunOptimize As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCancelOptimize As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiAdvancedSettings As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiOnlineManual As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCheckUpdate As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiOpenDalrilinSite As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiAbout As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiAdvancedSettingsToolbar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiOnlineManualToolbar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCheckUpdateToolbar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bsiStatusMessage As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents beiProgress As DevExpress.XtraBars.BarEditItem
    Friend WithEvents repProgressBar As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
    Friend WithEvents bbiDalrilinCredit As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCtxOpenSourceImage As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCtxOpenOutputImage As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCtxShowMetadataDetail As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCtxOpenSourceFolder As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCtxOpenOutputFolder As DevExpress.XtraBars.BarButtonItem
End Class
