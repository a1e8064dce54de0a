' Drives how the image list grid looks and what its menus can do. Row colors follow processing
' status first and privacy risk second, the privacy column is painted as a rounded badge, and a
' few other columns only get a text color. Every way a menu can open first calls
' UpdateRowActionStates, so item enablement matches the current selection, busy flag and file
' existence at that moment. Context commands act on the focused row through GetFocusedItem, except
' path copying, which walks every selected row. Browsers, viewers and Explorer are launched
' through small helpers that check their input and turn launch failures into warning dialogs.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports WebImagePrivacyOptimizer.Models
Imports WebImagePrivacyOptimizer.Services
Imports DevExpress.Data
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo

Partial Public Class MainForm
    Inherits Global.DevExpress.XtraEditors.XtraForm

#Region "プライベートメソッド (グリッド表示・コンテキストメニュー・起動)"

    ''' <summary>グリッドの行スタイルを更新する処理です。</summary>
    Private Sub gvImages_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles gvImages.RowStyle
        ' Negative handles are not data rows, so those rows keep the default look.
        If e.RowHandle < 0 Then Return

        Dim item = TryCast(gvImages.GetRow(e.RowHandle), ImageItem)
        If item Is Nothing Then Return

        ' The row counts as selected if either the view or the paint state flags say so.
        Dim isSelected = gvImages.IsRowSelected(e.RowHandle) OrElse (e.State And GridRowCellState.Selected) = GridRowCellState.Selected

        ' Order matters: status wins over risk, so a completed photo that had GPS gets the safe
        ' colors, and a failed one gets the red scheme whatever its risk. Only rows that match one
        ' branch are restyled.
        If item.Status = ItemProcessStatus.Failed Then
            e.Appearance.BackColor = If(isSelected, ColorGpsRowSelectedBg, ColorGpsRowBg)
            e.Appearance.ForeColor = ColorGpsText
            e.Appearance.Options.UseBackColor = True
            e.Appearance.Options.UseForeColor = True
            ' HighPriority lets these row colors take precedence over other appearance settings
            ' the grid would otherwise apply.
            e.HighPriority = True
        ElseIf item.Status = ItemProcessStatus.Completed Then
            e.Appearance.BackColor = If(isSelected, ColorSafeRowSelectedBg, ColorSafeRowBg)
            e.Appearance.ForeColor = ColorMainNavy
            e.Appearance.Options.UseBackColor = True
            e.Appearance.Options.UseForeColor = True
            e.HighPriority = True
        ElseIf item.PrivacyRisk = PrivacyRiskLevel.GpsDetected Then
            e.Appearance.BackColor = If(isSelected, ColorGpsRowSelectedBg, ColorGpsRowBg)
            e.Appearance.ForeColor = ColorGpsText
            e.Appearance.Options.UseBackColor = True
            e.Appearance.Options.UseForeColor = True
            e.HighPriority = True
        ElseIf item.PrivacyRisk = PrivacyRiskLevel.CameraModelDetected Then
            e.Appearance.BackColor = If(isSelected, ColorWarnRowSelectedBg, ColorWarnRowBg)
            e.Appearance.ForeColor = ColorMainNavy
            e.Appearance.Options.UseBackColor = True
            e.Appearance.Options.UseForeColor = True
            e.HighPriority = True
        End If
    End Sub

    ''' <summary>グリッドセルの個別描画を行う処理です。</summary>
    Private Sub gvImages_CustomDrawCell(sender As Object, e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles gvImages.CustomDrawCell
        If e.RowHandle < 0 Then Return
        Dim item = TryCast(gvImages.GetRow(e.RowHandle), ImageItem)
        If item Is Nothing Then Return

        ' The badge column is painted entirely here and marked handled. The other two columns only
        ' change the text color and still let the grid draw the cell.
        If e.Column Is colPrivacyBadge Then
            Dim bg As Color, fg As Color, border As Color

            ' MetadataOnly and NotFullyChecked share the warning palette with the camera model
            ' level, and any value not listed falls to a neutral slate scheme.
            Select Case item.PrivacyRisk
                Case PrivacyRiskLevel.GpsDetected
                    bg = ColorGpsRowSelectedBg : fg = ColorGpsText : border = ColorGpsBadgeBorder
                Case PrivacyRiskLevel.CameraModelDetected, PrivacyRiskLevel.MetadataOnly, PrivacyRiskLevel.NotFullyChecked
                    bg = ColorWarnBadgeBg : fg = ColorWarnText : border = ColorWarnBadgeBorder
                Case PrivacyRiskLevel.Safe
                    bg = ColorSafeBadgeBg : fg = ColorSafeText : border = ColorSafeBadgeBorder
                Case Else
                    bg = ColorNeutralBadgeBg : fg = ColorNeutralText : border = Color.FromArgb(203, 213, 225)
            End Select

            ' The cell background is filled first so the rounded corners of the badge show the row
            ' color.
            e.Appearance.FillRectangle(e.Cache, e.Bounds)
            ' The badge is inset 4 px on each side: a 120 x 22 cell at (0,0) gives a 112 x 14
            ' badge at (4,4). The 10 px floor keeps the rectangle usable when a column is shrunk
            ' very narrow.
            Dim badgeRect As New Rectangle(e.Bounds.X + 4, e.Bounds.Y + 4, Math.Max(10, e.Bounds.Width - 8), Math.Max(10, e.Bounds.Height - 8))

            ' The Graphics object is shared with other cells, so the smoothing mode is saved and
            ' restored after the antialiased badge is drawn.
            Dim previousSmoothingMode = e.Graphics.SmoothingMode
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            Using path As GraphicsPath = CreateRoundedRectanglePath(badgeRect, 10)
                Using brush As New SolidBrush(bg)
                    e.Graphics.FillPath(brush, path)
                End Using
                Using pen As New Pen(border, 1.0F)
                    e.Graphics.DrawPath(pen, path)
                End Using
            End Using
            e.Graphics.SmoothingMode = previousSmoothingMode

            ' GPS badges use bold text so the highest risk level stands out from the others.
            Dim textStyle As FontStyle = If(item.PrivacyRisk = PrivacyRiskLevel.GpsDetected, FontStyle.Bold, FontStyle.Regular)
            Using font As New Font("Yu Gothic UI", 8.25F, textStyle)
                ' EndEllipsis trims long badge text to fit, and NoPrefix stops an ampersand in the
                ' text from being treated as a mnemonic marker.
                Dim flags = TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix
                TextRenderer.DrawText(e.Graphics, item.PrivacyBadgeText, font, badgeRect, fg, flags)
            End Using

            ' Setting Handled stops the grid from drawing its default cell content over the badge.
            e.Handled = True

        ElseIf e.Column Is colReductionRate Then
            Dim val As Double = item.ReductionRateValue
            ' NaN means there is no rate yet, so the default color is kept. Zero or positive rates
            ' show in teal and negative rates in the warning color.
            If Not Double.IsNaN(val) Then
                e.Appearance.ForeColor = If(val >= 0, ColorAccentTeal, ColorWarnText)
                e.Appearance.Options.UseForeColor = True
            End If

        ElseIf e.Column Is colStatus Then
            ' Statuses not listed here keep the default text color.
            Select Case item.Status
                Case ItemProcessStatus.Completed
                    e.Appearance.ForeColor = ColorSafeText
                    e.Appearance.Options.UseForeColor = True
                Case ItemProcessStatus.Failed
                    e.Appearance.ForeColor = ColorGpsText
                    e.Appearance.Options.UseForeColor = True
                Case ItemProcessStatus.Processing
                    e.Appearance.ForeColor = ColorAccentBlue
                    e.Appearance.Options.UseForeColor = True
            End Select
        End If
    End Sub

    ''' <summary>指定された矩形に応じた角丸矩形のGraphicsPathを生成します。</summary>
    Private Shared Function CreateRoundedRectanglePath(rect As Rectangle, radius As Integer) As GraphicsPath
        ' The caller owns the returned path and must dispose it, as the badge painter does with
        ' Using.
        Dim path As New GraphicsPath()
        ' The radius is clamped to the smaller side so the arcs never exceed the rectangle. With
        ' radius 10 and a 112 x 14 badge it stays 10. On a 1 px tall rectangle it drops to 1, and
        ' a plain rectangle is used instead.
        Dim actualRadius = Math.Min(radius, Math.Min(rect.Width, rect.Height))
        If actualRadius <= 1 Then
            path.AddRectangle(rect)
        Else
            ' One square with sides of actualRadius is moved clockwise around the four corners,
            ' adding a quarter arc at each. The straight edges come from the path joining one arc
            ' to the next.
            Dim arcRect As New Rectangle(rect.Location, New Size(actualRadius, actualRadius))
            path.AddArc(arcRect, 180, 90)
            arcRect.X = rect.Right - actualRadius
            path.AddArc(arcRect, 270, 90)
            arcRect.Y = rect.Bottom - actualRadius
            path.AddArc(arcRect, 0, 90)
            arcRect.X = rect.Left
            path.AddArc(arcRect, 90, 90)
            ' CloseFigure adds the final left edge that joins the last arc back to the first.
            path.CloseFigure()
        End If
        Return path
    End Function

    ''' <summary>グリッドダブルクリック時の動作を処理します。</summary>
    Private Sub gvImages_DoubleClick(sender As Object, e As EventArgs) Handles gvImages.DoubleClick
        ShowFocusedItemMetadataDetail()
    End Sub

    ''' <summary>フォーカス行変更時の動作を処理します。</summary>
    Private Sub gvImages_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles gvImages.FocusedRowChanged
        UpdateRowActionStates()
    End Sub

    ''' <summary>選択行変更時の動作を処理します。</summary>
    Private Sub gvImages_SelectionChanged(sender As Object, e As DevExpress.Data.SelectionChangedEventArgs) Handles gvImages.SelectionChanged
        UpdateRowActionStates()
    End Sub

    ''' <summary>右クリック時に行を選択し、コンテキストメニューを表示します。</summary>
    Private Sub gvImages_MouseUp(sender As Object, e As MouseEventArgs) Handles gvImages.MouseUp
        ' Only right clicks open the menu; left-click selection is left entirely to the grid.
        If e.Button <> MouseButtons.Right Then Return

        Dim hitInfo As GridHitInfo = gvImages.CalcHitInfo(e.Location)
        ' Clicks on column headers or the column panel return early, so no popup appears there.
        If hitInfo.InColumn OrElse hitInfo.InColumnPanel Then Return

        If hitInfo.InRow OrElse hitInfo.InRowCell Then
            If hitInfo.RowHandle >= 0 Then
                ' Clicking a row outside the current selection replaces the selection with that
                ' one row. Clicking inside it only moves focus, so a multi-row selection survives
                ' for commands such as copying every selected path.
                If Not gvImages.IsRowSelected(hitInfo.RowHandle) Then
                    gvImages.ClearSelection()
                    gvImages.FocusedRowHandle = hitInfo.RowHandle
                    gvImages.SelectRow(hitInfo.RowHandle)
                Else
                    gvImages.FocusedRowHandle = hitInfo.RowHandle
                End If
            End If
        End If

        ' The menu also opens for clicks on empty grid space. UpdateRowActionStates then disables
        ' the row commands because no row is focused.
        UpdateRowActionStates()
        ' e.Location is relative to the grid control, so it is converted to screen coordinates for
        ' the popup.
        popupGridMenu.ShowPopup(grdImages.PointToScreen(e.Location))
    End Sub

    ''' <summary>Delete キー操作とアプリケーションキー（コンテキストメニューキー）を制御します。</summary>
    Private Sub grdImages_ProcessGridKey(sender As Object, e As KeyEventArgs) Handles grdImages.ProcessGridKey
        ' Delete is handled only when it acts. While busy, the key passes through to the grid
        ' unchanged.
        If e.KeyCode = Keys.Delete AndAlso Not _isBusy Then
            RemoveSelectedItems()
            e.Handled = True
            Return
        End If

        ' A menu opened from the keyboard has no mouse position, so the popup appears at a fixed
        ' 40,40 offset from the grid's top-left corner.
        If e.KeyCode = Keys.Apps OrElse (e.Shift AndAlso e.KeyCode = Keys.F10) Then
            UpdateRowActionStates()
            Dim screenPt = grdImages.PointToScreen(New Point(40, 40))
            popupGridMenu.ShowPopup(screenPt)
            e.Handled = True
        End If
    End Sub

    ''' <summary>メニュー表示時の状態更新を処理します。</summary>
    Private Sub bsiFile_Popup(sender As Object, e As EventArgs) Handles bsiFile.Popup
        UpdateRowActionStates()
    End Sub

    ''' <summary>メニュー表示時の状態更新を処理します。</summary>
    Private Sub bsiEdit_Popup(sender As Object, e As EventArgs) Handles bsiEdit.Popup
        UpdateRowActionStates()
    End Sub

    ''' <summary>メニュー表示時の状態更新を処理します。</summary>
    Private Sub bsiRun_Popup(sender As Object, e As EventArgs) Handles bsiRun.Popup
        UpdateRowActionStates()
    End Sub

    ''' <summary>ポップアップメニュー表示直前に状態を更新します。</summary>
    Private Sub popupGridMenu_BeforePopup(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles popupGridMenu.BeforePopup
        ' The popup refreshes here as well as in the right-click and key paths, so its state is
        ' current however it was raised.
        UpdateRowActionStates()
    End Sub

    ''' <summary>フォーカス行や選択状態の有無に応じて、メニュー項目の活性状態を更新します。</summary>
    Private Sub UpdateRowActionStates()
        ' Every flag is recomputed on each call, including the disk checks. Files deleted or moved
        ' since the last refresh disable their commands the next time a menu opens.
        Dim hasItems As Boolean = _items.Count > 0
        Dim focusedItem = GetFocusedItem()
        ' hasSelection also requires a focused item, and the AndAlso chains below rely on that:
        ' focusedItem is read only after hasSelection is True.
        Dim hasSelection As Boolean = hasItems AndAlso gvImages.SelectedRowsCount > 0 AndAlso focusedItem IsNot Nothing

        Dim canOpenSource As Boolean = hasSelection AndAlso System.IO.File.Exists(focusedItem.SourcePath)
        Dim canOpenOutput As Boolean = hasSelection AndAlso Not String.IsNullOrEmpty(focusedItem.OutputPath) AndAlso System.IO.File.Exists(focusedItem.OutputPath)
        Dim canOpenLastDir As Boolean = Not String.IsNullOrEmpty(_lastOutputDirectory) AndAlso System.IO.Directory.Exists(_lastOutputDirectory)
        ' Optimizing needs idle state, at least one item and a ready engine. The same flag also
        ' decides whether the button's custom text color is used, so the button looks inactive
        ' when it cannot run.
        Dim canRunOptimize As Boolean = Not _isBusy AndAlso hasItems AndAlso _isEngineReady

        bbiAddFiles.Enabled = Not _isBusy
        bbiAddFolder.Enabled = Not _isBusy
        ' List editing, output folder and settings commands are all off while busy, whatever the
        ' list holds, so the list cannot be edited through them during a run.
        bbiRemoveSelected.Enabled = If(_isBusy, False, hasSelection)
        bbiClearList.Enabled = If(_isBusy, False, hasItems)
        bbiRunOptimize.Enabled = canRunOptimize
        bbiRunOptimize.ItemAppearance.Normal.Options.UseForeColor = canRunOptimize
        ' Cancel is offered only during a run whose token source exists and has not been
        ' cancelled, so the button cannot issue a second cancel request.
        bbiCancelOptimize.Enabled = _isBusy AndAlso _workCts IsNot Nothing AndAlso Not _workCts.IsCancellationRequested
        bbiOpenLastOutputFolder.Enabled = If(_isBusy, False, canOpenLastDir)
        bbiAdvancedSettings.Enabled = Not _isBusy
        bbiAdvancedSettingsToolbar.Enabled = Not _isBusy

        ' Context commands look at the focused row only, even when several rows are selected. The
        ' map and GPS copy commands also need decimal coordinates, not just a GPS flag.
        bbiCtxOpenSourceImage.Enabled = canOpenSource
        bbiCtxOpenOutputImage.Enabled = canOpenOutput
        bbiCtxShowMetadataDetail.Enabled = hasSelection
        bbiCtxOpenSourceFolder.Enabled = hasSelection AndAlso Directory.Exists(focusedItem.SourceDirectory)
        bbiCtxOpenOutputFolder.Enabled = canOpenOutput
        bbiCtxCopySourcePath.Enabled = hasSelection
        bbiCtxCopyGpsCoords.Enabled = hasSelection AndAlso focusedItem.HasGpsCoordinates
        bbiCtxOpenGpsMap.Enabled = hasSelection AndAlso focusedItem.HasGpsCoordinates
    End Sub

#End Region

#Region "プライベートメソッド (コンテキストメニューコマンドイベント・UI反映)"

    ''' <summary>選択中の画像を既定のビューアで開きます。</summary>
    Private Sub bbiCtxOpenSourceImage_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiCtxOpenSourceImage.ItemClick
        ' With nothing focused nothing happens; OpenFileWithDefaultApp reports a missing file
        ' itself.
        Dim item = GetFocusedItem()
        If item IsNot Nothing Then OpenFileWithDefaultApp(item.SourcePath)
    End Sub

    ''' <summary>選択中の最適化済み画像を既定のビューアで開きます。</summary>
    Private Sub bbiCtxOpenOutputImage_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiCtxOpenOutputImage.ItemClick
        Dim item = GetFocusedItem()
        ' An empty OutputPath means there is no output yet, so the command does nothing.
        If item IsNot Nothing AndAlso Not String.IsNullOrEmpty(item.OutputPath) Then
            OpenFileWithDefaultApp(item.OutputPath)
        End If
    End Sub

    ''' <summary>メタデータ詳細パネルを表示します。</summary>
    Private Sub bbiCtxShowMetadataDetail_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiCtxShowMetadataDetail.ItemClick
        ShowFocusedItemMetadataDetail()
    End Sub

    ''' <summary>選択中の元ファイルが含まれるフォルダをエクスプローラで開きます。</summary>
    Private Sub bbiCtxOpenSourceFolder_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiCtxOpenSourceFolder.ItemClick
        Dim item = GetFocusedItem()
        If item IsNot Nothing Then
            OpenFileSelectedInExplorer(item.SourcePath)
        End If
    End Sub

    ''' <summary>選択中の出力済み画像が含まれるフォルダをエクスプローラで開きます。</summary>
    Private Sub bbiCtxOpenOutputFolder_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiCtxOpenOutputFolder.ItemClick
        Dim item = GetFocusedItem()
        If item IsNot Nothing AndAlso Not String.IsNullOrEmpty(item.OutputPath) Then
            OpenFileSelectedInExplorer(item.OutputPath)
        End If
    End Sub

    ''' <summary>選択されたすべてのファイルパスをクリップボードにコピーします。</summary>
    Private Sub bbiCtxCopySourcePath_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiCtxCopySourcePath.ItemClick
        ' Copies the source path of every selected row, one per line. For example, three selected
        ' rows give three lines and a status naming 3 items. With no selection, only the focused
        ' row is used. Rows with blank paths are skipped, and nothing is copied or announced when
        ' the list ends up empty.
        Dim selectedRows = gvImages.GetSelectedRows()
        Dim pathList As New List(Of String)()
        If selectedRows IsNot Nothing AndAlso selectedRows.Length > 0 Then
            For Each row In selectedRows
                Dim item = TryCast(gvImages.GetRow(row), ImageItem)
                If item IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(item.SourcePath) Then
                    pathList.Add(item.SourcePath)
                End If
            Next
        Else
            Dim focusedItem = GetFocusedItem()
            If focusedItem IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(focusedItem.SourcePath) Then
                pathList.Add(focusedItem.SourcePath)
            End If
        End If

        If pathList.Count > 0 Then
            Dim textToCopy As String = String.Join(Environment.NewLine, pathList)
            CopyTextToClipboard(textToCopy, String.Format(CultureInfo.InvariantCulture, "ファイルパス（{0}件）をクリップボードへコピーしました。", pathList.Count))
        End If
    End Sub

    ''' <summary>選択中の画像に記録されたGPS座標をクリップボードにコピーします。</summary>
    Private Sub bbiCtxCopyGpsCoords_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiCtxCopyGpsCoords.ItemClick
        Dim item = GetFocusedItem()
        If item IsNot Nothing AndAlso item.HasGpsCoordinates Then
            Dim coordText As String = item.GpsCoordinatesText
            ' Clipboard.SetText rejects an empty string, so blank coordinate text is skipped
            ' rather than passed on.
            If Not String.IsNullOrWhiteSpace(coordText) Then
                CopyTextToClipboard(coordText, "GPS座標をクリップボードへコピーしました：" & coordText)
            End If
        End If
    End Sub

    ''' <summary>選択中の画像のGPS座標を使って、Googleマップで位置を開きます。</summary>
    Private Sub bbiCtxOpenGpsMap_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiCtxOpenGpsMap.ItemClick
        Dim item = GetFocusedItem()
        If item IsNot Nothing AndAlso item.HasGpsCoordinates Then
            ' The user is asked first because the coordinates leave the machine. No is the default
            ' button, so pressing Enter does not send them.
            Dim confirmResult As DialogResult = XtraMessageBox.Show(Me, "地図を開くと、この写真に記録された緯度・経度が Google マップへ送信されます。開きますか？", "位置情報の送信を確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            If confirmResult = DialogResult.Yes Then
                ' Coordinates use InvariantCulture and six decimals, so the separator is always a
                ' dot and the comma between latitude and longitude stays unambiguous: 35.68 and
                ' 139.7 become 35.680000,139.700000. The .Value reads are reached only after
                ' HasGpsCoordinates was checked.
                Dim mapUrl As String = $"https://www.google.com/maps/search/?api=1&query={item.GpsLatitude.Value.ToString("0.000000", CultureInfo.InvariantCulture)},{item.GpsLongitude.Value.ToString("0.000000", CultureInfo.InvariantCulture)}"
                OpenExternalUrl(mapUrl)
            End If
        End If
    End Sub

    ''' <summary>テキストデータをクリップボードへ安全にコピーします。</summary>
    Private Sub CopyTextToClipboard(textValue As String, statusNotice As String)
        ' Clipboard access can fail, for example when another process holds the clipboard open.
        ' The error is shown as a warning instead of escaping the menu handler, and the status
        ' message is set only after a successful copy.
        Try
            Clipboard.SetText(textValue)
            SetStatusMessage(statusNotice, False, Nothing)
        Catch ex As Exception
            XtraMessageBox.Show(Me, "クリップボードへのコピーに失敗しました。" & Environment.NewLine & ex.Message, "コピーエラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>現在フォーカスされている行のデータオブジェクトを取得します。</summary>
    Private Function GetFocusedItem() As ImageItem
        Dim handle As Integer = gvImages.FocusedRowHandle
        ' A negative handle means no data row has focus, so callers get Nothing and must check for
        ' it.
        If handle < 0 Then Return Nothing
        Return TryCast(gvImages.GetRow(handle), ImageItem)
    End Function

    ''' <summary>フォーカス中の画像のメタデータ詳細情報をメッセージボックスに出力します。</summary>
    Private Sub ShowFocusedItemMetadataDetail()
        Dim item = GetFocusedItem()
        If item Is Nothing Then Return

        Dim sb As New StringBuilder()
        sb.AppendLine("【ファイル情報】")
        sb.AppendLine("ファイル名: " & item.FileName)
        sb.AppendLine("元パス: " & item.SourcePath)
        ' When no format was detected, the upper-cased file extension is shown instead.
        sb.AppendLine("形式 / 解像度: " & If(String.IsNullOrEmpty(item.DetectedFormat), item.SourceExtension.ToUpperInvariant(), item.DetectedFormat) & " / " & item.ResolutionText)
        sb.AppendLine("元サイズ: " & item.OriginalSizeText)
        If Not String.IsNullOrEmpty(item.OrientationDescription) Then
            sb.AppendLine("回転情報: " & item.OrientationDescription)
        End If

        sb.AppendLine()
        sb.AppendLine("【プライバシー・メタデータ診断】")
        sb.AppendLine("診断結果: " & item.PrivacyBadgeText)
        ' This note appears only for the NotFullyChecked risk level.
        If item.PrivacyRisk = PrivacyRiskLevel.NotFullyChecked Then
            sb.AppendLine("※50MBを超えるため、画像データより後ろに記録された情報は確認していません（「完全削除」ONの一括軽量化では削除されます）。")
        End If
        sb.AppendLine("GPS位置情報: " & If(item.HasGps, "あり（" & item.GpsSummary & "）", "なし"))
        If item.HasGpsCoordinates Then
            sb.AppendLine("GPS座標（10進）: " & item.GpsCoordinatesText)
        End If
        sb.AppendLine("撮影機種: " & item.CameraModelDisplay)
        sb.AppendLine("EXIF: " & If(item.HasExif, "あり", "なし") & " / IPTC: " & If(item.HasIptc, "あり", "なし") & " / XMP: " & If(item.HasXmp, "あり", "なし") & " / 文字情報（コメント等）: " & If(item.HasTextMetadata, "あり", "なし"))
        sb.AppendLine("ICCカラープロファイル: " & If(item.HasColorProfile, "あり", "なし"))
        ' The result and error sections are exclusive. A completed item shows its output details;
        ' otherwise the error text appears only if there is one.
        If item.Status = ItemProcessStatus.Completed Then
            sb.AppendLine()
            sb.AppendLine("【変換結果】")
            sb.AppendLine("出力パス: " & item.OutputPath)
            ' InvariantCulture keeps the width and height free of locale-specific number
            ' formatting.
            sb.AppendLine(String.Format(CultureInfo.InvariantCulture, "出力解像度: {0} × {1}", item.OptimizedWidth, item.OptimizedHeight))
            sb.AppendLine("変換後サイズ: " & item.OptimizedSizeText & "（削減率: " & item.ReductionRateText & "）")
        ElseIf Not String.IsNullOrEmpty(item.ErrorMessage) Then
            sb.AppendLine()
            sb.AppendLine("【エラー詳細】")
            sb.AppendLine(item.ErrorMessage)
        End If
        XtraMessageBox.Show(Me, sb.ToString(), "画像メタデータ・診断詳細", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>アプリケーション終了要求メニュー項目のクリックイベントハンドラです。</summary>
    Private Sub bbiExit_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiExit.ItemClick
        ' Close goes through the form's normal closing events rather than ending the process
        ' directly.
        MyBase.Close()
    End Sub

    ''' <summary>オンラインマニュアルのリンクを開きます。</summary>
    Private Sub bbiOnlineManual_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiOnlineManual.ItemClick, bbiOnlineManualToolbar.ItemClick
        OpenExternalUrl(UrlOnlineManual)
    End Sub

    ''' <summary>最新リリースのページを開きます。</summary>
    Private Sub bbiCheckUpdate_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiCheckUpdate.ItemClick, bbiCheckUpdateToolbar.ItemClick
        OpenExternalUrl(UrlLatestRelease)
    End Sub

    ''' <summary>クレジット表記のURLを開きます。</summary>
    Private Sub bbiOpenDalrilinSite_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiOpenDalrilinSite.ItemClick, bbiDalrilinCredit.ItemClick
        OpenExternalUrl(UrlOfficialSite)
    End Sub

    ''' <summary>アプリケーションのアバウトダイアログを表示します。</summary>
    Private Sub bbiAbout_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiAbout.ItemClick
        ' Using disposes the dialog once the modal call returns.
        Using aboutDlg As New AboutForm()
            aboutDlg.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>外部ブラウザでURLを開きます。</summary>
    Private Sub OpenExternalUrl(targetUrl As String)
        If String.IsNullOrWhiteSpace(targetUrl) Then Return
        Try
            ' UseShellExecute must be True so the shell resolves the URL to the default browser.
            ' With it off, Process.Start would try to run the URL as an executable.
            Dim psi As New ProcessStartInfo(targetUrl) With {.UseShellExecute = True}
            ' The returned Process, which can be Nothing when no new process is started, is
            ' disposed at once, and a Using block tolerates Nothing. The launched program is not
            ' tracked.
            Using p = Process.Start(psi)
            End Using
        Catch ex As Exception
            XtraMessageBox.Show(Me, "ブラウザを起動できませんでした。" & Environment.NewLine & ex.Message, "リンク起動エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>既定のアプリケーションでファイルを開きます。</summary>
    Private Sub OpenFileWithDefaultApp(filePath As String)
        ' A missing file is reported with a dialog instead of letting the shell raise its own
        ' error.
        If String.IsNullOrWhiteSpace(filePath) OrElse Not File.Exists(filePath) Then
            XtraMessageBox.Show(Me, "対象の画像ファイルが見つかりませんでした。", "ファイルを開けません", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        Try
            ' The shell picks the application registered for the file's type.
            Dim psi As New ProcessStartInfo(filePath) With {.UseShellExecute = True}
            Using p = Process.Start(psi)
            End Using
        Catch ex As Exception
            XtraMessageBox.Show(Me, "画像を開けませんでした。" & Environment.NewLine & ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>エクスプローラでディレクトリを開きます。</summary>
    Private Sub OpenDirectoryInExplorer(folderPath As String)
        If String.IsNullOrWhiteSpace(folderPath) OrElse Not Directory.Exists(folderPath) Then
            XtraMessageBox.Show(Me, "出力フォルダが見つかりませんでした。", "フォルダを開けません", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        Try
            ' The folder path is quoted so that paths with spaces reach Explorer as one argument.
            Dim psi As New ProcessStartInfo("explorer.exe", """" & folderPath & """") With {.UseShellExecute = True}
            Using p = Process.Start(psi)
            End Using
        Catch ex As Exception
            XtraMessageBox.Show(Me, "フォルダを開けませんでした。" & Environment.NewLine & ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>ファイルを選択した状態でエクスプローラを開きます。</summary>
    Private Sub OpenFileSelectedInExplorer(filePath As String)
        ' A blank path does nothing, with no message.
        If String.IsNullOrWhiteSpace(filePath) Then Return
        Try
            If File.Exists(filePath) Then
                ' The /select, switch opens the containing folder with the file highlighted, and
                ' the quotes keep paths with spaces intact.
                Dim psi As New ProcessStartInfo("explorer.exe", "/select,""" & filePath & """") With {.UseShellExecute = True}
                Using proc = Process.Start(psi)
                End Using
            Else
                ' If the file is gone, its directory is opened instead, but only if it still
                ' exists; otherwise nothing happens.
                Dim dirPath As String = Path.GetDirectoryName(filePath)
                If Not String.IsNullOrEmpty(dirPath) AndAlso Directory.Exists(dirPath) Then
                    OpenDirectoryInExplorer(dirPath)
                End If
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Me, "フォルダを開けませんでした。" & Environment.NewLine & ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>フォームリソースを解放します。</summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            ' components holds the designer-created components and is disposed only on explicit
            ' disposal, not during finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Base disposal runs in Finally so the form's own resources are released even if a
            ' component throws while disposing.
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

End Class
