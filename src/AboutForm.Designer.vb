<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AboutForm
    Inherits DevExpress.XtraEditors.XtraForm

    'Form はコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.pnlBanner = New DevExpress.XtraEditors.PanelControl()
        Me.lblBannerIcon = New DevExpress.XtraEditors.LabelControl()
        Me.lblVersion = New DevExpress.XtraEditors.LabelControl()
        Me.lblProductTitle = New DevExpress.XtraEditors.LabelControl()
        Me.pnlBody = New DevExpress.XtraEditors.PanelControl()
        Me.pnlInfoCard = New DevExpress.XtraEditors.PanelControl()
        Me.lblDescription = New DevExpress.XtraEditors.LabelControl()
        Me.lblEngineInfo = New DevExpress.XtraEditors.LabelControl()
        Me.lblCopyright = New DevExpress.XtraEditors.LabelControl()
        Me.hlkLatestVersion = New DevExpress.XtraEditors.HyperlinkLabelControl()
        Me.hlkOfficialSite = New DevExpress.XtraEditors.HyperlinkLabelControl()
        Me.pnlButtons = New DevExpress.XtraEditors.PanelControl()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.pnlBanner, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBanner.SuspendLayout()
        CType(Me.pnlBody, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBody.SuspendLayout()
        CType(Me.pnlInfoCard, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlInfoCard.SuspendLayout()
        CType(Me.pnlButtons, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBanner
        '
        Me.pnlBanner.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.pnlBanner.Appearance.Options.UseBackColor = True
        Me.pnlBanner.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlBanner.Controls.Add(Me.lblVersion)
        Me.pnlBanner.Controls.Add(Me.lblProductTitle)
        Me.pnlBanner.Controls.Add(Me.lblBannerIcon)
        Me.pnlBanner.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlBanner.Location = New System.Drawing.Point(0, 0)
        Me.pnlBanner.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.pnlBanner.LookAndFeel.UseDefaultLookAndFeel = False
        Me.pnlBanner.Name = "pnlBanner"
        Me.pnlBanner.Size = New System.Drawing.Size(520, 76)
        Me.pnlBanner.TabIndex = 0
        '
        'lblBannerIcon
        '
        Me.lblBannerIcon.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lblBannerIcon.Location = New System.Drawing.Point(18, 18)
        Me.lblBannerIcon.Name = "lblBannerIcon"
        Me.lblBannerIcon.Size = New System.Drawing.Size(40, 40)
        Me.lblBannerIcon.TabIndex = 0
        Me.lblBannerIcon.Text = ""
        '
        'lblVersion
        '
        Me.lblVersion.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!)
        Me.lblVersion.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.lblVersion.Appearance.Options.UseFont = True
        Me.lblVersion.Appearance.Options.UseForeColor = True
        Me.lblVersion.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lblVersion.Location = New System.Drawing.Point(68, 43)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(436, 18)
        Me.lblVersion.TabIndex = 2
        Me.lblVersion.Text = "バージョン 1.0.0"
        '
        'lblProductTitle
        '
        Me.lblProductTitle.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 11.25!, System.Drawing.FontStyle.Bold)
        Me.lblProductTitle.Appearance.ForeColor = System.Drawing.Color.White
        Me.lblProductTitle.Appearance.Options.UseFont = True
        Me.lblProductTitle.Appearance.Options.UseForeColor = True
        Me.lblProductTitle.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lblProductTitle.Location = New System.Drawing.Point(68, 16)
        Me.lblProductTitle.Name = "lblProductTitle"
        Me.lblProductTitle.Size = New System.Drawing.Size(436, 24)
        Me.lblProductTitle.TabIndex = 1
        Me.lblProductTitle.Text = "WebP/AVIF画像軽量化＆GPS住所削除ツール by WELDALIA"
        '
        'pnlButtons
        '
        Me.pnlButtons.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlButtons.Controls.Add(Me.btnClose)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 270)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(520, 52)
        Me.pnlButtons.TabIndex = 2
        '
        'btnClose
        '
        Me.btnClose.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 9.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.Appearance.Options.UseFont = True
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnClose.Location = New System.Drawing.Point(400, 10)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(102, 32)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "閉じる"
        '
        'pnlBody
        '
        Me.pnlBody.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlBody.Controls.Add(Me.pnlInfoCard)
        Me.pnlBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBody.Location = New System.Drawing.Point(0, 76)
        Me.pnlBody.Name = "pnlBody"
        Me.pnlBody.Padding = New System.Windows.Forms.Padding(16, 14, 16, 6)
        Me.pnlBody.Size = New System.Drawing.Size(520, 194)
        Me.pnlBody.TabIndex = 1
        '
        'pnlInfoCard
        '
        Me.pnlInfoCard.Controls.Add(Me.hlkOfficialSite)
        Me.pnlInfoCard.Controls.Add(Me.hlkLatestVersion)
        Me.pnlInfoCard.Controls.Add(Me.lblCopyright)
        Me.pnlInfoCard.Controls.Add(Me.lblEngineInfo)
        Me.pnlInfoCard.Controls.Add(Me.lblDescription)
        Me.pnlInfoCard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlInfoCard.Location = New System.Drawing.Point(16, 14)
        Me.pnlInfoCard.Name = "pnlInfoCard"
        Me.pnlInfoCard.Size = New System.Drawing.Size(488, 174)
        Me.pnlInfoCard.TabIndex = 0
        '
        'lblDescription
        '
        Me.lblDescription.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.75!)
        Me.lblDescription.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.lblDescription.Appearance.Options.UseFont = True
        Me.lblDescription.Appearance.Options.UseForeColor = True
        Me.lblDescription.Appearance.Options.UseTextOptions = True
        Me.lblDescription.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.lblDescription.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lblDescription.Location = New System.Drawing.Point(14, 12)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(458, 52)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "スマホ・デジカメ写真のGPS位置情報（自宅・店舗の住所漏れリスク）やEXIF/IPTC/" &
    "XMPメタデータを自動検出して完全削除し、WebP / AVIF / JPEG / PNG へ一括軽量化す" &
    "る無料Windowsデスクトップソフトです。"
        '
        'lblEngineInfo
        '
        Me.lblEngineInfo.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!)
        Me.lblEngineInfo.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.lblEngineInfo.Appearance.Options.UseFont = True
        Me.lblEngineInfo.Appearance.Options.UseForeColor = True
        Me.lblEngineInfo.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lblEngineInfo.Location = New System.Drawing.Point(14, 70)
        Me.lblEngineInfo.Name = "lblEngineInfo"
        Me.lblEngineInfo.Size = New System.Drawing.Size(458, 18)
        Me.lblEngineInfo.TabIndex = 1
        Me.lblEngineInfo.Text = "処理方式：完全ローカル実行（画像はパソコン内のみで処理・外部送信なし）"
        '
        'lblCopyright
        '
        Me.lblCopyright.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!)
        Me.lblCopyright.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.lblCopyright.Appearance.Options.UseFont = True
        Me.lblCopyright.Appearance.Options.UseForeColor = True
        Me.lblCopyright.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lblCopyright.Location = New System.Drawing.Point(14, 92)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Size = New System.Drawing.Size(458, 18)
        Me.lblCopyright.TabIndex = 2
        Me.lblCopyright.Text = "Copyright (C) WELDALIA ／ 同梱ライブラリのライセンスは README.txt を参照"
        '
        'hlkLatestVersion
        '
        Me.hlkLatestVersion.AllowHtmlString = True
        Me.hlkLatestVersion.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.75!)
        Me.hlkLatestVersion.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.hlkLatestVersion.Appearance.Options.UseFont = True
        Me.hlkLatestVersion.Appearance.Options.UseForeColor = True
        Me.hlkLatestVersion.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.hlkLatestVersion.Location = New System.Drawing.Point(14, 120)
        Me.hlkLatestVersion.Name = "hlkLatestVersion"
        Me.hlkLatestVersion.Size = New System.Drawing.Size(370, 18)
        Me.hlkLatestVersion.TabIndex = 3
        Me.hlkLatestVersion.Text = "最新版を確認：<href=https://weldalia-web.example/freesoft/>https://weldalia-web.ex" &
    "ample/freesoft/</href>"
        '
        'hlkOfficialSite
        '
        Me.hlkOfficialSite.AllowHtmlString = True
        Me.hlkOfficialSite.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.75!)
        Me.hlkOfficialSite.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.hlkOfficialSite.Appearance.Options.UseFont = True
        Me.hlkOfficialSite.Appearance.Options.UseForeColor = True
        Me.hlkOfficialSite.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.hlkOfficialSite.Location = New System.Drawing.Point(14, 144)
        Me.hlkOfficialSite.Name = "hlkOfficialSite"
        Me.hlkOfficialSite.Size = New System.Drawing.Size(370, 18)
        Me.hlkOfficialSite.TabIndex = 4
        Me.hlkOfficialSite.Text = "提供：HP作成ソフト WELDALIA（<href=https://weldalia-web.example/>https://weldalia-we" &
    "b.example/</href>）"
        '
        'AboutForm
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(520, 322)
        Me.Controls.Add(Me.pnlBody)
        Me.Controls.Add(Me.pnlBanner)
        Me.Controls.Add(Me.pnlButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "バージョン情報"
        CType(Me.pnlBanner, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBanner.ResumeLayout(False)
        CType(Me.pnlBody, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBody.ResumeLayout(False)
        CType(Me.pnlInfoCard, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlInfoCard.ResumeLayout(False)
        Me.pnlInfoCard.PerformLayout()
        CType(Me.pnlButtons, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlBanner As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblBannerIcon As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblProductTitle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblVersion As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlBody As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pnlInfoCard As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblDescription As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblEngineInfo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblCopyright As DevExpress.XtraEditors.LabelControl
    Friend WithEvents hlkLatestVersion As DevExpress.XtraEditors.HyperlinkLabelControl
    Friend WithEvents hlkOfficialSite As DevExpress.XtraEditors.HyperlinkLabelControl
    Friend WithEvents pnlButtons As DevExpress.XtraEditors.PanelControl
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
End Class
