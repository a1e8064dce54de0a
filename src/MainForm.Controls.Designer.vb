Partial Class MainForm
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents bbiCtxCopySourcePath As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCtxCopyGpsCoords As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCtxOpenGpsMap As DevExpress.XtraBars.BarButtonItem

    Friend WithEvents splitMain As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents pnlLeftSettings As DevExpress.XtraEditors.PanelControl
    Friend WithEvents layoutSettings As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents cboOutputFormat As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblFormatHint As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblQualityCaption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents trkQuality As DevExpress.XtraEditors.TrackBarControl
    Friend WithEvents cboResizePreset As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents spnCustomWidth As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents lcgRoot As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents lcgFormat As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents lciOutputFormat As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lciFormatHint As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lciQualityCaption As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lciQualityTrack As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lcgResize As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents lciResizePreset As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lciCustomWidth As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents esiBottomFiller As DevExpress.XtraLayout.EmptySpaceItem

    Friend WithEvents pnlRightMain As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pnlRightHeader As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblHeaderCount As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblHeaderSep As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblHeaderGpsAlert As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlHeaderSpacer As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pnlGridContainer As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pnlDropOverlay As DevExpress.XtraEditors.PanelControl
    Friend WithEvents picDropIcon As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents lblDropTitle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDropSub As DevExpress.XtraEditors.LabelControl
    Friend WithEvents grdImages As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvImages As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents colFileName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colResolution As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colOriginalSize As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colPrivacyBadge As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colCameraModel As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colOptimizedSize As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colReductionRate As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colStatus As DevExpress.XtraGrid.Columns.GridColumn

    Friend WithEvents pnlSummaryCard As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pnlSummaryAccentBar As DevExpress.XtraEditors.PanelControl
    Friend WithEvents btnOpenOutputFolder As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblSummaryDetail As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblSummaryHeadline As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblSummaryCaption As DevExpress.XtraEditors.LabelControl
End Class
