<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SettingsDialog
    Inherits DevExpress.XtraEditors.XtraForm

    'フォーム：基本クラスを上書きして、コンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.layoutMain = New DevExpress.XtraLayout.LayoutControl()
        Me.chkDoNotEnlarge = New DevExpress.XtraEditors.CheckEdit()
        Me.chkStripMetadata = New DevExpress.XtraEditors.CheckEdit()
        Me.chkPreserveColorProfile = New DevExpress.XtraEditors.CheckEdit()
        Me.lblAutoOrientNote = New DevExpress.XtraEditors.LabelControl()
        Me.rgOutputDestination = New DevExpress.XtraEditors.RadioGroup()
        Me.btnEditOutputFolder = New DevExpress.XtraEditors.ButtonEdit()
        Me.lcgRoot = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.lcgPrivacy = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.lciStripMetadata = New DevExpress.XtraLayout.LayoutControlItem()
        Me.lciPreserveColorProfile = New DevExpress.XtraLayout.LayoutControlItem()
        Me.lciAutoOrientNote = New DevExpress.XtraLayout.LayoutControlItem()
        Me.lcgDestination = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.lciOutputDestination = New DevExpress.XtraLayout.LayoutControlItem()
        Me.lciOutputFolder = New DevExpress.XtraLayout.LayoutControlItem()
        Me.lcgResizeDetail = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.lciDoNotEnlarge = New DevExpress.XtraLayout.LayoutControlItem()
        Me.esiBottom = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.pnlFooter = New DevExpress.XtraEditors.PanelControl()
        Me.btnResetDefaults = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.layoutMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.layoutMain.SuspendLayout()
        CType(Me.chkDoNotEnlarge.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkStripMetadata.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkPreserveColorProfile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rgOutputDestination.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnEditOutputFolder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lcgRoot, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lcgPrivacy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciStripMetadata, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciPreserveColorProfile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciAutoOrientNote, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lcgDestination, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciOutputDestination, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciOutputFolder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lcgResizeDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lciDoNotEnlarge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.esiBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlFooter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'layoutMain
        '
        Me.layoutMain.Controls.Add(Me.chkDoNotEnlarge)
        Me.layoutMain.Controls.Add(Me.btnEditOutputFolder)
        Me.layoutMain.Controls.Add(Me.rgOutputDestination)
        Me.layoutMain.Controls.Add(Me.lblAutoOrientNote)
        Me.layoutMain.Controls.Add(Me.chkPreserveColorProfile)
        Me.layoutMain.Controls.Add(Me.chkStripMetadata)
        Me.layoutMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.layoutMain.Location = New System.Drawing.Point(0, 0)
        Me.layoutMain.Name = "layoutMain"
        Me.layoutMain.Root = Me.lcgRoot
        Me.layoutMain.Size = New System.Drawing.Size(520, 392)
        Me.layoutMain.TabIndex = 0
        Me.layoutMain.Text = "詳細設定"
        '
        'chkStripMetadata
        '
        Me.chkStripMetadata.EditValue = True
        Me.chkStripMetadata.Location = New System.Drawing.Point(24, 42)
        Me.chkStripMetadata.Name = "chkStripMetadata"
        Me.chkStripMetadata.Properties.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 9.25!, System.Drawing.FontStyle.Bold)
        Me.chkStripMetadata.Properties.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(185, Byte), Integer), CType(CType(28, Byte), Integer), CType(CType(28, Byte), Integer))
        Me.chkStripMetadata.Properties.Appearance.Options.UseFont = True
        Me.chkStripMetadata.Properties.Appearance.Options.UseForeColor = True
        Me.chkStripMetadata.Properties.Caption = "GPS・EXIF・IPTC・XMPを完全削除（推奨）"
        Me.chkStripMetadata.Size = New System.Drawing.Size(456, 22)
        Me.chkStripMetadata.StyleController = Me.layoutMain
        Me.chkStripMetadata.TabIndex = 0
        '
        'chkPreserveColorProfile
        '
        Me.chkPreserveColorProfile.EditValue = True
        Me.chkPreserveColorProfile.Location = New System.Drawing.Point(24, 68)
        Me.chkPreserveColorProfile.Name = "chkPreserveColorProfile"
        Me.chkPreserveColorProfile.Properties.Caption = "カラープロファイル（ICC）のみ維持して色味を保護"
        Me.chkPreserveColorProfile.Size = New System.Drawing.Size(456, 22)
        Me.chkPreserveColorProfile.StyleController = Me.layoutMain
        Me.chkPreserveColorProfile.TabIndex = 1
        '
        'lblAutoOrientNote
        '
        Me.lblAutoOrientNote.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.lblAutoOrientNote.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.lblAutoOrientNote.Appearance.Options.UseFont = True
        Me.lblAutoOrientNote.Appearance.Options.UseForeColor = True
        Me.lblAutoOrientNote.Appearance.Options.UseTextOptions = True
        Me.lblAutoOrientNote.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.lblAutoOrientNote.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblAutoOrientNote.Location = New System.Drawing.Point(24, 94)
        Me.lblAutoOrientNote.Name = "lblAutoOrientNote"
        Me.lblAutoOrientNote.Size = New System.Drawing.Size(456, 28)
        Me.lblAutoOrientNote.StyleController = Me.layoutMain
        Me.lblAutoOrientNote.TabIndex = 2
        Me.lblAutoOrientNote.Text = "※スマホの回転情報（Exif Orientation）は削除前に自動正立するため、縦撮り写真の向き崩れを防ぎます。"
        '
        'rgOutputDestination
        '
        Me.rgOutputDestination.EditValue = 0
        Me.rgOutputDestination.Location = New System.Drawing.Point(24, 166)
        Me.rgOutputDestination.Name = "rgOutputDestination"
        Me.rgOutputDestination.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rgOutputDestination.Properties.Appearance.Options.UseBackColor = True
        Me.rgOutputDestination.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rgOutputDestination.Properties.Columns = 1
        Me.rgOutputDestination.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(0, "元フォルダ内の「optimized\」サブフォルダへ保存（推奨）"), New DevExpress.XtraEditors.Controls.RadioGroupItem(1, "指定したフォルダへ保存")})
        Me.rgOutputDestination.SelectedIndex = 0
        Me.rgOutputDestination.Size = New System.Drawing.Size(472, 54)
        Me.rgOutputDestination.StyleController = Me.layoutMain
        Me.rgOutputDestination.TabIndex = 3
        '
        'btnEditOutputFolder
        '
        Me.btnEditOutputFolder.Enabled = False
        Me.btnEditOutputFolder.Location = New System.Drawing.Point(24, 218)
        Me.btnEditOutputFolder.Name = "btnEditOutputFolder"
        Me.btnEditOutputFolder.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis)})
        Me.btnEditOutputFolder.Properties.NullValuePrompt = "保存先フォルダを選択..."
        Me.btnEditOutputFolder.Properties.NullValuePromptShowForEmptyValue = True
        Me.btnEditOutputFolder.Properties.ReadOnly = True
        Me.btnEditOutputFolder.Size = New System.Drawing.Size(456, 24)
        Me.btnEditOutputFolder.StyleController = Me.layoutMain
        Me.btnEditOutputFolder.TabIndex = 4
        '
        'chkDoNotEnlarge
        '
        Me.chkDoNotEnlarge.EditValue = True
        Me.chkDoNotEnlarge.Location = New System.Drawing.Point(24, 286)
        Me.chkDoNotEnlarge.Name = "chkDoNotEnlarge"
        Me.chkDoNotEnlarge.Properties.Caption = "元より小さい画像は拡大しない（画質劣化防止）"
        Me.chkDoNotEnlarge.Size = New System.Drawing.Size(456, 22)
        Me.chkDoNotEnlarge.StyleController = Me.layoutMain
        Me.chkDoNotEnlarge.TabIndex = 5
        '
        'lcgRoot
        '
        Me.lcgRoot.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True
        Me.lcgRoot.GroupBordersVisible = False
        Me.lcgRoot.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.lcgPrivacy, Me.lcgDestination, Me.lcgResizeDetail, Me.esiBottom})
        Me.lcgRoot.Name = "lcgRoot"
        Me.lcgRoot.Padding = New DevExpress.XtraLayout.Utils.Padding(12, 12, 10, 8)
        Me.lcgRoot.Size = New System.Drawing.Size(520, 392)
        Me.lcgRoot.TextVisible = False
        '
        'lcgPrivacy
        '
        Me.lcgPrivacy.AppearanceGroup.Font = New System.Drawing.Font("Yu Gothic UI", 9.25!, System.Drawing.FontStyle.Bold)
        Me.lcgPrivacy.AppearanceGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.lcgPrivacy.AppearanceGroup.Options.UseFont = True
        Me.lcgPrivacy.AppearanceGroup.Options.UseForeColor = True
        Me.lcgPrivacy.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.lciStripMetadata, Me.lciPreserveColorProfile, Me.lciAutoOrientNote})
        Me.lcgPrivacy.Location = New System.Drawing.Point(0, 0)
        Me.lcgPrivacy.Name = "lcgPrivacy"
        Me.lcgPrivacy.Padding = New DevExpress.XtraLayout.Utils.Padding(10, 10, 8, 8)
        Me.lcgPrivacy.Size = New System.Drawing.Size(480, 126)
        Me.lcgPrivacy.Text = "プライバシー・メタデータ削除"
        '
        'lciStripMetadata
        '
        Me.lciStripMetadata.Control = Me.chkStripMetadata
        Me.lciStripMetadata.Location = New System.Drawing.Point(0, 0)
        Me.lciStripMetadata.Name = "lciStripMetadata"
        Me.lciStripMetadata.Size = New System.Drawing.Size(456, 26)
        Me.lciStripMetadata.TextVisible = False
        '
        'lciPreserveColorProfile
        '
        Me.lciPreserveColorProfile.Control = Me.chkPreserveColorProfile
        Me.lciPreserveColorProfile.Location = New System.Drawing.Point(0, 26)
        Me.lciPreserveColorProfile.Name = "lciPreserveColorProfile"
        Me.lciPreserveColorProfile.Size = New System.Drawing.Size(456, 26)
        Me.lciPreserveColorProfile.TextVisible = False
        '
        'lciAutoOrientNote
        '
        Me.lciAutoOrientNote.Control = Me.lblAutoOrientNote
        Me.lciAutoOrientNote.Location = New System.Drawing.Point(0, 52)
        Me.lciAutoOrientNote.Name = "lciAutoOrientNote"
        Me.lciAutoOrientNote.Size = New System.Drawing.Size(456, 34)
        Me.lciAutoOrientNote.TextVisible = False
        '
        'lcgDestination
        '
        Me.lcgDestination.AppearanceGroup.Font = New System.Drawing.Font("Yu Gothic UI", 9.25!, System.Drawing.FontStyle.Bold)
        Me.lcgDestination.AppearanceGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.lcgDestination.AppearanceGroup.Options.UseFont = True
        Me.lcgDestination.AppearanceGroup.Options.UseForeColor = True
        Me.lcgDestination.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.lciOutputDestination, Me.lciOutputFolder})
        Me.lcgDestination.Location = New System.Drawing.Point(0, 126)
        Me.lcgDestination.Name = "lcgDestination"
        Me.lcgDestination.Padding = New DevExpress.XtraLayout.Utils.Padding(10, 10, 8, 8)
        Me.lcgDestination.Size = New System.Drawing.Size(480, 122)
        Me.lcgDestination.Text = "保存先フォルダ（元ファイルは上書きしません）"
        '
        'lciOutputDestination
        '
        Me.lciOutputDestination.Control = Me.rgOutputDestination
        Me.lciOutputDestination.Location = New System.Drawing.Point(0, 0)
        Me.lciOutputDestination.MaxSize = New System.Drawing.Size(0, 58)
        Me.lciOutputDestination.MinSize = New System.Drawing.Size(100, 54)
        Me.lciOutputDestination.Name = "lciOutputDestination"
        Me.lciOutputDestination.Size = New System.Drawing.Size(472, 56)
        Me.lciOutputDestination.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.lciOutputDestination.TextVisible = False
        '
        'lciOutputFolder
        '
        Me.lciOutputFolder.Control = Me.btnEditOutputFolder
        Me.lciOutputFolder.Location = New System.Drawing.Point(0, 54)
        Me.lciOutputFolder.Name = "lciOutputFolder"
        Me.lciOutputFolder.Size = New System.Drawing.Size(456, 28)
        Me.lciOutputFolder.TextVisible = False
        '
        'lcgResizeDetail
        '
        Me.lcgResizeDetail.AppearanceGroup.Font = New System.Drawing.Font("Yu Gothic UI", 9.25!, System.Drawing.FontStyle.Bold)
        Me.lcgResizeDetail.AppearanceGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.lcgResizeDetail.AppearanceGroup.Options.UseFont = True
        Me.lcgResizeDetail.AppearanceGroup.Options.UseForeColor = True
        Me.lcgResizeDetail.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.lciDoNotEnlarge})
        Me.lcgResizeDetail.Location = New System.Drawing.Point(0, 248)
        Me.lcgResizeDetail.Name = "lcgResizeDetail"
        Me.lcgResizeDetail.Padding = New DevExpress.XtraLayout.Utils.Padding(10, 10, 8, 8)
        Me.lcgResizeDetail.Size = New System.Drawing.Size(480, 66)
        Me.lcgResizeDetail.Text = "リサイズ詳細"
        '
        'lciDoNotEnlarge
        '
        Me.lciDoNotEnlarge.Control = Me.chkDoNotEnlarge
        Me.lciDoNotEnlarge.Location = New System.Drawing.Point(0, 0)
        Me.lciDoNotEnlarge.Name = "lciDoNotEnlarge"
        Me.lciDoNotEnlarge.Size = New System.Drawing.Size(456, 26)
        Me.lciDoNotEnlarge.TextVisible = False
        '
        'esiBottom
        '
        Me.esiBottom.AllowHotTrack = False
        Me.esiBottom.Location = New System.Drawing.Point(0, 314)
        Me.esiBottom.Name = "esiBottom"
        Me.esiBottom.Size = New System.Drawing.Size(480, 10)
        Me.esiBottom.TextSize = New System.Drawing.Size(0, 0)
        '
        'pnlFooter
        '
        Me.pnlFooter.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlFooter.Controls.Add(Me.btnResetDefaults)
        Me.pnlFooter.Controls.Add(Me.btnCancel)
        Me.pnlFooter.Controls.Add(Me.btnOk)
        Me.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFooter.Location = New System.Drawing.Point(0, 392)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Size = New System.Drawing.Size(520, 52)
        Me.pnlFooter.TabIndex = 1
        '
        'btnResetDefaults
        '
        Me.btnResetDefaults.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnResetDefaults.Location = New System.Drawing.Point(14, 10)
        Me.btnResetDefaults.Name = "btnResetDefaults"
        Me.btnResetDefaults.Size = New System.Drawing.Size(112, 32)
        Me.btnResetDefaults.TabIndex = 2
        Me.btnResetDefaults.Text = "既定値に戻す"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 9.25!, System.Drawing.FontStyle.Bold)
        Me.btnOk.Appearance.Options.UseFont = True
        Me.btnOk.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOk.Location = New System.Drawing.Point(302, 10)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(98, 32)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(408, 10)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(98, 32)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "キャンセル"
        '
        'SettingsDialog
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(520, 444)
        Me.Controls.Add(Me.layoutMain)
        Me.Controls.Add(Me.pnlFooter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SettingsDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "詳細設定"
        CType(Me.layoutMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.layoutMain.ResumeLayout(False)
        CType(Me.chkDoNotEnlarge.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkStripMetadata.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkPreserveColorProfile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rgOutputDestination.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnEditOutputFolder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lcgRoot, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lcgPrivacy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciStripMetadata, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciPreserveColorProfile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciAutoOrientNote, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lcgDestination, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciOutputDestination, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciOutputFolder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lcgResizeDetail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lciDoNotEnlarge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.esiBottom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlFooter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFooter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents layoutMain As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents chkDoNotEnlarge As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkStripMetadata As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkPreserveColorProfile As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents lblAutoOrientNote As DevExpress.XtraEditors.LabelControl
    Friend WithEvents rgOutputDestination As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents btnEditOutputFolder As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents lcgRoot As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents lcgPrivacy As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents lciStripMetadata As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lciPreserveColorProfile As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lciAutoOrientNote As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lcgDestination As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents lciOutputDestination As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lciOutputFolder As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lcgResizeDetail As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents lciDoNotEnlarge As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents esiBottom As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents pnlFooter As DevExpress.XtraEditors.PanelControl
    Friend WithEvents btnResetDefaults As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
End Class
