' Keeps the main window's controls in step with the optimizer's state: the status bar, progress,
' settings controls, the summary card, the list header, drag-and-drop and window closing. The
' _isBusy flag is shared by almost every handler and is set through SetBusyState. A close while
' busy is deferred in three steps. FormClosing cancels _workCts, sets _closeRequestedWhileBusy and
' refuses the close. When the batch ends, CloseIfRequestedAfterWork clears _isBusy and posts
' Close. That Close runs FormClosing again on its non-busy path, which saves the window bounds.
' Settings controls are turned into an OptimizeOptions snapshot by BuildCurrentOptions; the
' advanced fields are taken from the form's own fields.
Imports System.IO
Imports System.Globalization
Imports System.Text
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports WebImagePrivacyOptimizer.Models
Imports WebImagePrivacyOptimizer.Services

Partial Public Class MainForm
    Inherits XtraForm

    ''' <summary>
    ''' Only highlighting the credit item shows the hand cursor; any other link, or none, restores
    ''' the default. Each child control in the bottom dock is set too, since the cursor comes from
    ''' whichever control is under the pointer.
    ''' </summary>
    Private Sub barManager_HighlightedLinkChanged(sender As Object, e As HighlightedLinkChangedEventArgs) Handles barManager.HighlightedLinkChanged
        Dim targetCursor As Cursor = If(e.Link IsNot Nothing AndAlso e.Link.Item Is Me.bbiDalrilinCredit, Cursors.Hand, Cursors.Default)
        Me.barDockControlBottom.Cursor = targetCursor
        For Each c As Control In Me.barDockControlBottom.Controls
            c.Cursor = targetCursor
        Next
    End Sub

    ''' <summary>
    ''' When idle, the close goes ahead and only the bounds are saved. When busy, the first close
    ''' asks whether to cancel and quit. A second user close, made while the deferred close is still
    ''' pending, offers to quit without waiting.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If _isBusy Then
            ' This path is reached only after an earlier confirmed user close has set
            ' _closeRequestedWhileBusy and the batch has not yet finished.
            If _closeRequestedWhileBusy AndAlso e.CloseReason = CloseReason.UserClosing Then
                Dim forceResult = XtraMessageBox.Show(Me, "処理の中断を待っています。待たずに今すぐ終了しますか？" & Environment.NewLine & "処理中の画像は、不完全なファイルとして保存先に残る場合があります。", "強制終了の確認", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If forceResult <> DialogResult.Yes Then
                    e.Cancel = True
                    Return
                End If
                ' Yes leaves e.Cancel False, so the form closes while work is still running; its
                ' bounds are saved first.
                FormLocationHelper.SaveMainFormBounds(Me)
                Return
            Else
                Dim closeResult = XtraMessageBox.Show(Me, "現在処理を実行中です。処理を中断してアプリケーションを終了しますか？", "終了確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If closeResult <> DialogResult.Yes Then
                    e.Cancel = True
                    Return
                End If
            End If

            ' The modal message box keeps the message loop running, so the work can finish while
            ' it is open; re-check before cancelling. The close then goes ahead and saves the bounds.
            If Not Me._isBusy Then
                FormLocationHelper.SaveMainFormBounds(Me)
                Return
            End If

            ' Cancellation is cooperative: the batch stops after the image in progress, then
            ' CloseIfRequestedAfterWork finishes the close.
            If Me._workCts IsNot Nothing Then Me._workCts.Cancel()

            ' For a user close, the window stays open until the work ends, and further cancel
            ' clicks are disabled. Other close reasons leave e.Cancel False, so the form closes
            ' now and the bounds are saved below.
            If e.CloseReason = CloseReason.UserClosing Then
                Me._closeRequestedWhileBusy = True
                e.Cancel = True
                bbiCancelOptimize.Enabled = False
                SetStatusMessage("処理を中断しています。処理中の画像が終わり次第、終了します...")
            End If
        End If

        ' Reached when the form was not busy, or when a confirmed non-user close is going ahead
        ' during work.
        If Not e.Cancel Then
            FormLocationHelper.SaveMainFormBounds(Me)
        End If
    End Sub

    Private Sub pnlGridContainer_Resize(sender As Object, e As EventArgs) Handles pnlGridContainer.Resize
        CenterDropOverlay()
    End Sub

    Private Sub pnlDropOverlay_Paint(sender As Object, e As PaintEventArgs) Handles pnlDropOverlay.Paint
        ' The 1-pixel inset and 3-pixel shrink keep the 1.5-pixel dashed stroke inside the panel;
        ' a 200x100 panel gives the rectangle (1,1,197,97). Panels smaller than 4 pixels in either
        ' direction draw nothing.
        Dim borderRect = New Rectangle(1, 1, pnlDropOverlay.Width - 3, pnlDropOverlay.Height - 3)
        If borderRect.Width <= 0 OrElse borderRect.Height <= 0 Then Return

        ' The previous smoothing mode is put back after drawing, so anti-aliasing does not carry
        ' over to later drawing on the same Graphics.
        Dim previousSmoothingMode = e.Graphics.SmoothingMode
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Using path As Drawing2D.GraphicsPath = CreateRoundedRectanglePath(borderRect, 12)
            Using pen As New Pen(ColorDropBorder, 1.5F)
                pen.DashStyle = Drawing2D.DashStyle.Dash
                e.Graphics.DrawPath(pen, path)
            End Using
        End Using
        e.Graphics.SmoothingMode = previousSmoothingMode
    End Sub

    Private Sub CenterDropOverlay()
        If pnlDropOverlay Is Nothing OrElse pnlGridContainer Is Nothing Then Return
        ' The overlay is centred with integer division but kept at least 16 px from the left and
        ' 36 px from the top. For example, a 300-wide container with a 400-wide overlay gives
        ' (300-400)\2 = -50, which is clamped to 16.
        Dim x = Math.Max(16, (pnlGridContainer.ClientSize.Width - pnlDropOverlay.Width) \ 2)
        Dim y = Math.Max(36, (pnlGridContainer.ClientSize.Height - pnlDropOverlay.Height) \ 2)
        pnlDropOverlay.Location = New Point(x, y)
    End Sub

    ''' <summary>
    ''' VerifyRuntimeAvailable reports success as its result and fills err by reference; err is
    ''' shown to the user only on failure. _isEngineReady keeps the outcome for other code to check.
    ''' </summary>
    Private Sub VerifyMagickEngineOnStartup()
        Dim err As String = String.Empty
        _isEngineReady = MagickNativeLoader.VerifyRuntimeAvailable(err)

        If _isEngineReady Then
            SetStatusMessage("準備完了：画像またはフォルダをドラッグ＆ドロップしてください", isAlert:=False, iconKey:="EngineReady")
        Else
            SetStatusMessage("画像処理機能の初期化に失敗しました", isAlert:=True, iconKey:="EngineError")
            XtraMessageBox.Show(Me, err, "初期化エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' A null message becomes an empty caption. Non-alert messages reset the colour to Empty with
    ''' UseForeColor off, so the skin's default colour applies again. The icon changes only when a
    ''' key is given; without a key, the previous icon stays.
    ''' </summary>
    Private Sub SetStatusMessage(message As String, Optional isAlert As Boolean = False, Optional iconKey As String = Nothing)
        bsiStatusMessage.Caption = If(message, String.Empty)
        If isAlert Then
            bsiStatusMessage.ItemAppearance.Normal.ForeColor = ColorStatusBarAlert
            bsiStatusMessage.ItemAppearance.Normal.Options.UseForeColor = True
        Else
            bsiStatusMessage.ItemAppearance.Normal.ForeColor = Color.Empty
            bsiStatusMessage.ItemAppearance.Normal.Options.UseForeColor = False
        End If

        ' アイコン制御: 共通ヘルパーでSVG描画
        If Not String.IsNullOrEmpty(iconKey) Then
            bsiStatusMessage.ImageOptions.SvgImage = SvgIconHelper.GetIcon(iconKey)
            bsiStatusMessage.ImageOptions.SvgImageSize = New Size(14, 14)
            bsiStatusMessage.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        End If
    End Sub

    Private Sub SetProgressPercent(percent As Integer)
        ' Values are clamped to 0..100 before display: 130 shows 100 and -5 shows 0.
        Dim safe As Integer = Math.Max(0, Math.Min(100, percent))
        beiProgress.EditValue = safe
    End Sub

    ''' <summary>
    ''' Drop handlers are attached to every descendant, so a drop works over any child control. A
    ''' BarDockControl and its whole subtree are skipped. Call this only once per control tree,
    ''' because AddHandler adds a further subscription on each call.
    ''' </summary>
    Private Sub InitializeDragDropRecursive(parent As Control)
        If TypeOf parent Is BarDockControl Then Return
        parent.AllowDrop = True
        AddHandler parent.DragEnter, AddressOf Common_DragEnter
        AddHandler parent.DragDrop, AddressOf Common_DragDrop
        For Each child As Control In parent.Controls
            InitializeDragDropRecursive(child)
        Next
    End Sub

    ''' <summary>
    ''' Drops are accepted only while idle, and only when the data carries file-drop paths; those
    ''' drops get the Copy effect.
    ''' </summary>
    Private Sub Common_DragEnter(sender As Object, e As DragEventArgs)
        If _isBusy Then
            e.Effect = DragDropEffects.None
            Return
        End If
        If e.Data IsNot Nothing AndAlso e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
            Return
        End If
        e.Effect = DragDropEffects.None
    End Sub

    Private Sub cboOutputFormat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboOutputFormat.SelectedIndexChanged
        SyncSettingsControlState()
    End Sub

    Private Sub trkQuality_EditValueChanged(sender As Object, e As EventArgs) Handles trkQuality.EditValueChanged
        UpdateQualityLabel()
    End Sub

    Private Sub cboResizePreset_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboResizePreset.SelectedIndexChanged
        SyncSettingsControlState()
    End Sub

    ''' <summary>
    ''' The menu item and the toolbar button share this handler. While a batch runs the dialog is
    ''' not opened, so the advanced options cannot change mid-run.
    ''' </summary>
    Private Sub bbiAdvancedSettings_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiAdvancedSettings.ItemClick, bbiAdvancedSettingsToolbar.ItemClick
        If _isBusy Then Return
        ShowAdvancedSettingsDialog()
    End Sub

    ''' <summary>
    ''' The dialog starts from the current options. On OK, only the five advanced fields are copied
    ''' back; format, resize preset and quality stay with the main controls. Returns True only when
    ''' the user accepted.
    ''' </summary>
    Private Function ShowAdvancedSettingsDialog() As Boolean
        Using dialog As New SettingsDialog(BuildCurrentOptions())
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                Dim result = dialog.ResultOptions
                Me._doNotEnlarge = result.DoNotEnlarge
                Me._stripMetadata = result.StripMetadata
                Me._preserveColorProfile = result.PreserveColorProfile
                Me._useSourceOptimizedSubfolder = result.UseSourceOptimizedSubfolder
                Me._customOutputDirectory = result.CustomOutputDirectory
                Return True
            End If
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Call this after _isBusy or a combo selection changes. The quality slider is enabled only
    ''' when idle and the format is not PNG. The custom width box is enabled only when idle and the
    ''' Custom preset is chosen.
    ''' </summary>
    Private Sub SyncSettingsControlState()
        Dim outputFormat As OutputImageFormat = GetSelectedOutputFormat()
        Dim losslessOutput = (outputFormat = OutputImageFormat.Png)
        trkQuality.Enabled = (Not _isBusy) AndAlso (Not losslessOutput)
        Select Case outputFormat
            Case OutputImageFormat.WebP
                lblFormatHint.Text = "HP・SNS向けの標準推奨形式です。"
            Case OutputImageFormat.Avif
                lblFormatHint.Text = "次世代の超軽量形式（変換はやや低速）。"
            Case OutputImageFormat.Jpeg
                lblFormatHint.Text = "互換性の高い標準写真形式です。"
            Case OutputImageFormat.Png
                lblFormatHint.Text = "画質劣化ゼロで透過を維持します。"
            Case Else
                lblFormatHint.Text = "元の形式を維持して軽量化します。"
        End Select
        UpdateQualityLabel()

        Dim preset As ResizeWidthPreset = GetSelectedResizePreset()
        spnCustomWidth.Enabled = (Not _isBusy) AndAlso (preset = ResizeWidthPreset.Custom)
    End Sub

    ''' <summary>
    ''' PNG shows a fixed lossless caption whatever the slider position. Otherwise the label comes
    ''' from bands: 90 and above, 78–89, 65–77, and below 65. For example, 85 falls in the 78 band
    ''' and 64 in the lowest.
    ''' </summary>
    Private Sub UpdateQualityLabel()
        If GetSelectedOutputFormat() = OutputImageFormat.Png Then
            lblQualityCaption.Text = "画質: 可逆圧縮（劣化なし）"
            Return
        End If
        Dim q As Integer = trkQuality.Value
        Dim qualityLabel As String
        If q >= 90 Then
            qualityLabel = "超高画質"
        ElseIf q >= 78 Then
            qualityLabel = "標準推奨"
        ElseIf q >= 65 Then
            qualityLabel = "軽量重視"
        Else
            qualityLabel = "最軽量"
        End If
        lblQualityCaption.Text = String.Format(CultureInfo.InvariantCulture, "画質: {0}%（{1}）", q, qualityLabel)
    End Sub

    ''' <summary>
    ''' Combo indexes map to formats in item order, so reordering the combo items requires changing
    ''' this mapping. No selection (-1) or any unknown index falls back to WebP.
    ''' </summary>
    Private Function GetSelectedOutputFormat() As OutputImageFormat
        Select Case cboOutputFormat.SelectedIndex
            Case 0
                Return OutputImageFormat.WebP
            Case 1
                Return OutputImageFormat.Avif
            Case 2
                Return OutputImageFormat.Jpeg
            Case 3
                Return OutputImageFormat.Png
            Case 4
                Return OutputImageFormat.KeepOriginal
            Case Else
                Return OutputImageFormat.WebP
        End Select
    End Function

    ''' <summary>
    ''' Same index-to-item coupling as the format combo. No selection or an unknown index falls back
    ''' to Original.
    ''' </summary>
    Private Function GetSelectedResizePreset() As ResizeWidthPreset
        Select Case cboResizePreset.SelectedIndex
            Case 0
                Return ResizeWidthPreset.Original
            Case 1
                Return ResizeWidthPreset.Width1600
            Case 2
                Return ResizeWidthPreset.Width1200
            Case 3
                Return ResizeWidthPreset.Width800
            Case 4
                Return ResizeWidthPreset.Custom
            Case Else
                Return ResizeWidthPreset.Original
        End Select
    End Function

    ''' <summary>
    ''' The custom width comes from the spin editor's Decimal value; Convert.ToInt32 rounds half to
    ''' even, so 1200.5 becomes 1200. A null custom directory becomes empty, and surrounding spaces
    ''' are trimmed.
    ''' </summary>
    Private Function BuildCurrentOptions() As OptimizeOptions
        Return New OptimizeOptions With {
            .OutputFormat = GetSelectedOutputFormat(),
            .ResizePreset = GetSelectedResizePreset(),
            .CustomMaxWidth = Convert.ToInt32(spnCustomWidth.Value),
            .DoNotEnlarge = Me._doNotEnlarge,
            .Quality = trkQuality.Value,
            .StripMetadata = Me._stripMetadata,
            .PreserveColorProfile = Me._preserveColorProfile,
            .UseSourceOptimizedSubfolder = Me._useSourceOptimizedSubfolder,
            .CustomOutputDirectory = (If(Me._customOutputDirectory, String.Empty)).Trim()
        }
    End Function

    Private Sub bbiCancelOptimize_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiCancelOptimize.ItemClick
        RequestCancelWork()
    End Sub

    ''' <summary>
    ''' The guard ignores clicks when idle, when no token exists, or when cancellation was already
    ''' requested. The button is disabled first, so a repeated click cannot send the request again.
    ''' </summary>
    Private Sub RequestCancelWork()
        If _isBusy AndAlso _workCts IsNot Nothing AndAlso Not _workCts.IsCancellationRequested Then
            bbiCancelOptimize.Enabled = False
            SetStatusMessage("キャンセル要求を送信しました。実行中の画像が終了し次第停止します...")
            _workCts.Cancel()
        End If
    End Sub

    ''' <summary>
    ''' The summary and its primary directory are kept for the open-folder buttons. A cancelled run
    ''' resets progress to 0 and shows warning colours; a finished run shows 100 and the normal
    ''' colours.
    ''' </summary>
    Private Sub ShowCompletionSummary(summary As BatchOptimizeSummary)
        _lastSummary = summary
        _lastOutputDirectory = summary.PrimaryOutputDirectory

        If summary.WasCanceled Then
            SetProgressPercent(0)
            lblSummaryCaption.Text = "処理を途中でキャンセルしました（完了済みの画像のみ出力されています）"
            lblSummaryCaption.Appearance.ForeColor = ColorWarnText
            pnlSummaryAccentBar.Appearance.BackColor = ColorWarnText
            pnlSummaryCard.Appearance.BackColor = ColorWarnBadgeBg
            pnlSummaryCard.Appearance.BorderColor = ColorWarnBadgeBorder
            SetStatusMessage(String.Format(CultureInfo.InvariantCulture, "キャンセル中断：成功 {0}件 / キャンセル {1}件 / 失敗 {2}件", summary.SuccessCount, summary.CanceledCount, summary.FailedCount))
        Else
            SetProgressPercent(100)
            lblSummaryCaption.Text = "一括軽量化が完了しました（元ファイルは上書きせず安全に保持しています）"
            lblSummaryCaption.Appearance.ForeColor = ColorSafeText
            pnlSummaryAccentBar.Appearance.BackColor = ColorAccentTeal
            pnlSummaryCard.Appearance.BackColor = ColorSafeBadgeBg
            pnlSummaryCard.Appearance.BorderColor = ColorSafeBadgeBorder
            SetStatusMessage(String.Format(CultureInfo.InvariantCulture, "処理完了：{0}件中 {1}件成功（{2:0.0}秒）", summary.TotalCount, summary.SuccessCount, summary.Elapsed.TotalSeconds))
        End If
        lblSummaryHeadline.Text = summary.BuildHeadlineText()

        ' Failed and cancelled counts appear only when above zero: 8 succeeded and 2 failed gives
        ' the success part, then the failed part, then metadata and time. With more than one
        ' output directory, only the count is shown and the primary directory is the one opened.
        Dim detail As New StringBuilder
        detail.AppendFormat(CultureInfo.InvariantCulture, "成功 {0}件", summary.SuccessCount)
        If summary.FailedCount > 0 Then detail.AppendFormat(CultureInfo.InvariantCulture, " / 失敗 {0}件", summary.FailedCount)
        If summary.CanceledCount > 0 Then detail.AppendFormat(CultureInfo.InvariantCulture, " / キャンセル {0}件", summary.CanceledCount)
        detail.AppendFormat(CultureInfo.InvariantCulture, " ｜ メタデータ削除 {0}件 ｜ 処理時間 {1:0.0}秒", summary.MetadataRemovedCount, summary.Elapsed.TotalSeconds)
        If summary.OutputDirectories.Count > 1 Then
            detail.AppendFormat(CultureInfo.InvariantCulture, " ｜ 出力先 {0}箇所（先頭フォルダを開きます）", summary.OutputDirectories.Count)
        ElseIf Not String.IsNullOrEmpty(summary.PrimaryOutputDirectory) Then
            detail.AppendFormat(CultureInfo.InvariantCulture, " ｜ 保存先: {0}", summary.PrimaryOutputDirectory)
        End If
        lblSummaryDetail.Text = detail.ToString()

        ' The open buttons are enabled only if the directory still exists when the summary is
        ' shown; this is not checked again on click.
        Dim canOpen As Boolean = Not String.IsNullOrEmpty(_lastOutputDirectory) AndAlso Directory.Exists(_lastOutputDirectory)
        btnOpenOutputFolder.Enabled = canOpen
        bbiOpenLastOutputFolder.Enabled = canOpen
        pnlSummaryCard.Visible = True
    End Sub

    Private Sub btnOpenOutputFolder_Click(sender As Object, e As EventArgs) Handles btnOpenOutputFolder.Click
        OpenDirectoryInExplorer(_lastOutputDirectory)
    End Sub

    Private Sub bbiOpenLastOutputFolder_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiOpenLastOutputFolder.ItemClick
        OpenDirectoryInExplorer(_lastOutputDirectory)
    End Sub

    ''' <summary>
    ''' Stops the item list from raising change events during bulk updates. Every call must be
    ''' paired with ResumeItemChangeNotifications, or bound views stop seeing changes.
    ''' </summary>
    Private Sub SuspendItemChangeNotifications()
        _items.RaiseListChangedEvents = False
    End Sub

    Private Sub ResumeItemChangeNotifications()
        _items.RaiseListChangedEvents = True
    End Sub

    ''' <summary>
    ''' Returns True when a deferred close was requested. _isBusy is cleared first so the coming
    ''' FormClosing takes its non-busy path and saves the bounds. BeginInvoke runs Close after the
    ''' current handler unwinds. No close is posted when the form is already disposed, disposing, or
    ''' has no handle.
    ''' </summary>
    Private Function CloseIfRequestedAfterWork() As Boolean
        If Not _closeRequestedWhileBusy Then Return False
        _isBusy = False

        If Me.IsDisposed OrElse Me.Disposing OrElse Not Me.IsHandleCreated Then
            Return True
        End If

        Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        Return True
    End Function

    ''' <summary>
    ''' _isBusy is set before SyncSettingsControlState, because that method reads it to enable or
    ''' disable the slider and the width box.
    ''' </summary>
    Private Sub SetBusyState(busy As Boolean, Optional statusMessage As String = Nothing)
        _isBusy = busy
        cboOutputFormat.Enabled = Not busy
        cboResizePreset.Enabled = Not busy
        SyncSettingsControlState()

        UpdateRowActionStates()
        If Not String.IsNullOrEmpty(statusMessage) Then
            SetStatusMessage(statusMessage)
        End If
    End Sub

    ''' <summary>
    ''' The drop overlay shows only for an empty list. Negative sizes count as 0 in the total. Items
    ''' count as unchecked when they are NotFullyChecked, or Unknown and not Failed. The header
    ''' shows the first case that applies: GPS found, then unchecked items, then all clear, then the
    ''' empty list. One GPS item plus three unchecked shows only the GPS alert.
    ''' </summary>
    Private Sub UpdateEmptyOverlayAndHeader()
        Dim totalCount As Integer = _items.Count
        pnlDropOverlay.Visible = (totalCount = 0)
        If pnlDropOverlay.Visible Then
            pnlDropOverlay.BringToFront()
            CenterDropOverlay()
        End If

        Dim totalSizeB As Long = _items.Sum(Function(x) Math.Max(0L, x.OriginalSizeBytes))
        Dim gpsCount As Integer = _items.AsEnumerable().Count(Function(x) x.PrivacyRisk = PrivacyRiskLevel.GpsDetected)
        Dim unknownCount As Integer = _items.AsEnumerable().Count(Function(x) x.PrivacyRisk = PrivacyRiskLevel.NotFullyChecked OrElse
                                                                (x.PrivacyRisk = PrivacyRiskLevel.Unknown AndAlso x.Status <> ItemProcessStatus.Failed))

        If totalCount = 0 Then
            lblHeaderCount.Text = "投入画像: 0件"
        Else
            lblHeaderCount.Text = String.Format(CultureInfo.InvariantCulture, "投入画像: {0}件（合計 {1}）", totalCount, ImageItem.FormatByteSize(totalSizeB))
        End If

        If gpsCount > 0 Then
            lblHeaderGpsAlert.Text = String.Format(CultureInfo.InvariantCulture, "⚠ GPS位置情報検出: {0}件（要削除）", gpsCount)
            lblHeaderGpsAlert.Appearance.BackColor = ColorGpsRowBg
            lblHeaderGpsAlert.Appearance.ForeColor = ColorGpsText
            lblHeaderGpsAlert.Appearance.Options.UseBackColor = True
            lblHeaderGpsAlert.Appearance.Options.UseForeColor = True
        ElseIf unknownCount > 0 Then
            lblHeaderGpsAlert.Text = String.Format(CultureInfo.InvariantCulture, "GPS位置情報検出: 0件（未確認 {0}件）", unknownCount)
            lblHeaderGpsAlert.Appearance.BackColor = ColorWarnBadgeBg
            lblHeaderGpsAlert.Appearance.ForeColor = ColorWarnText
            lblHeaderGpsAlert.Appearance.Options.UseBackColor = True
            lblHeaderGpsAlert.Appearance.Options.UseForeColor = True
        ElseIf totalCount > 0 Then
            lblHeaderGpsAlert.Text = "GPS位置情報検出: 0件（安全）"
            lblHeaderGpsAlert.Appearance.BackColor = ColorSafeBadgeBg
            lblHeaderGpsAlert.Appearance.ForeColor = ColorSafeText
            lblHeaderGpsAlert.Appearance.Options.UseBackColor = True
            lblHeaderGpsAlert.Appearance.Options.UseForeColor = True
        Else
            lblHeaderGpsAlert.Text = "GPS位置情報検出: 0件"
            lblHeaderGpsAlert.Appearance.BackColor = Color.Empty
            lblHeaderGpsAlert.Appearance.ForeColor = Color.Empty
            lblHeaderGpsAlert.Appearance.Options.UseBackColor = False
            lblHeaderGpsAlert.Appearance.Options.UseForeColor = False
        End If

        LayoutRightHeaderItems()
        UpdateRowActionStates()
    End Sub

    ''' <summary>
    ''' The header items are placed left to right from x = 12 with 8-pixel gaps and centred
    ''' vertically. A zero height before layout falls back to 32, and the alert's top is kept at 4
    ''' or more.
    ''' </summary>
    Private Sub LayoutRightHeaderItems()
        Dim containerHeight As Integer = pnlRightHeader.ClientSize.Height
        If containerHeight <= 0 Then containerHeight = 32

        lblHeaderCount.Location = New Point(12, (containerHeight - lblHeaderCount.Height) \ 2)
        lblHeaderSep.Location = New Point(lblHeaderCount.Right + 8, (containerHeight - lblHeaderSep.Height) \ 2)
        lblHeaderGpsAlert.Location = New Point(lblHeaderSep.Right + 8, Math.Max(4, (containerHeight - lblHeaderGpsAlert.Height) \ 2))
    End Sub

    Private Sub bbiRemoveSelected_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiRemoveSelected.ItemClick
        RemoveSelectedItems()
    End Sub

    Private Sub bbiClearList_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiClearList.ItemClick
        ClearAllItems()
    End Sub

    ''' <summary>
    ''' Does nothing while busy or when the list is already empty; otherwise it also hides the
    ''' summary card and resets progress.
    ''' </summary>
    Private Sub ClearAllItems()
        If _isBusy OrElse _items.Count = 0 Then Return
        _items.Clear()
        pnlSummaryCard.Visible = False
        SetProgressPercent(0)
        SetStatusMessage("一覧をクリアしました。画像またはフォルダをドロップしてください。")
        UpdateEmptyOverlayAndHeader()
        UpdateRowActionStates()
    End Sub

    ''' <summary>
    ''' Selected row handles are resolved to items before anything is removed, since removing from
    ''' _items changes which row a handle points to. Handles that do not resolve to an ImageItem are
    ''' skipped.
    ''' </summary>
    Private Sub RemoveSelectedItems()
        If _isBusy Then Return
        Dim selectedHandles As Integer() = gvImages.GetSelectedRows()
        If selectedHandles Is Nothing OrElse selectedHandles.Length = 0 Then Return

        Dim rowsToRemove As New List(Of ImageItem)()
        For Each h In selectedHandles
            Dim row As ImageItem = TryCast(gvImages.GetRow(h), ImageItem)
            If row IsNot Nothing Then rowsToRemove.Add(row)
        Next

        ' The grid's BeginUpdate/EndUpdate pair is closed in Finally, so a failed removal cannot
        ' leave the grid frozen.
        gvImages.BeginUpdate()
        Try
            For Each row In rowsToRemove
                _items.Remove(row)
            Next
        Finally
            gvImages.EndUpdate()
        End Try

        ' The summary card is hidden only when the removal empties the list; a partial removal
        ' keeps the last summary visible.
        If _items.Count = 0 Then
            pnlSummaryCard.Visible = False
        End If

        UpdateEmptyOverlayAndHeader()
        UpdateRowActionStates()
    End Sub

End Class
