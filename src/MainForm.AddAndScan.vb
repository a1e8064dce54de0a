' Adds dropped files, files picked in a dialog, or a picked folder to the image list, then runs a
' GPS privacy scan on the newly added items only. Each add entry point checks _isBusy and passes
' its paths to AddAndScanPathsAsync. That method expands the paths on a worker thread, skips paths
' already in _items (ignoring case), appends the new items as Scanning, and awaits
' ExifInspectService.InspectBatchAsync with a fresh _workCts. While the scan runs, list change
' notifications are suspended, so OnProgressChanged repaints rows one at a time. The Finally block
' turns leftover Scanning rows into Canceled and restores the idle state.
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports System.Globalization
Imports System.Threading
Imports WebImagePrivacyOptimizer.Services
Imports WebImagePrivacyOptimizer.Models

Partial Public Class MainForm
    Inherits XtraForm

#Region "コマンドイベントハンドラ"

    ''' <summary>
    ''' ドロップされたファイル／フォルダを一覧へ追加：非同期追加処理へ委ねる
    ''' </summary>
    Private Async Sub Common_DragDrop(sender As Object, e As DragEventArgs)
        If _isBusy Then Return ' 処理中は追加・操作を受け付けない
        If e.Data Is Nothing OrElse Not e.Data.GetDataPresent(DataFormats.FileDrop) Then Return
        ' TryCast yields Nothing when the FileDrop payload is not a String array, and the next
        ' check rejects that case.
        Dim paths As String() = TryCast(e.Data.GetData(DataFormats.FileDrop), String())
        If paths Is Nothing OrElse paths.Length = 0 Then Return
        Await AddAndScanPathsAsync(paths)
    End Sub

    ''' <summary>
    ''' ファイル追加コマンド：ダイアログで選択したファイルを一覧へ登録し、スキャン開始
    ''' </summary>
    Private Async Sub bbiAddFiles_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiAddFiles.ItemClick
        If _isBusy Then Return ' 処理中は追加操作を受け付けない
        Await ShowAddFilesDialogAsync()
    End Sub

    ''' <summary>空状態オーバーレイのクリック（ファイル追加ダイアログを起動する）</summary>
    Private Async Sub pnlDropOverlay_Click(sender As Object, e As EventArgs) _
        Handles pnlDropOverlay.Click, picDropIcon.Click, lblDropTitle.Click, lblDropSub.Click
        If _isBusy Then Return
        Await ShowAddFilesDialogAsync()
    End Sub

    ''' <summary>
    ''' Shared by the add button and the empty-state overlay. The dialog stays open in its Using
    ''' block until the whole add-and-scan has been awaited.
    ''' </summary>
    Private Async Function ShowAddFilesDialogAsync() As System.Threading.Tasks.Task
        Using dlg = New OpenFileDialog()
            dlg.Title = "軽量化・GPSチェックする画像ファイルを選択"
            dlg.Multiselect = True
            dlg.Filter = "対応画像ファイル (*.jpg;*.jpeg;*.png;*.webp;*.heic;*.heif;*.bmp)|*.jpg;*.jpeg;*.png;*.webp;*.heic;*.heif;*.bmp|すべてのファイル (*.*)|*.*"
            If dlg.ShowDialog(Me) <> DialogResult.OK OrElse dlg.FileNames.Length <= 0 Then
                Return
            End If
            Await AddAndScanPathsAsync(dlg.FileNames)
        End Using
    End Function

    ''' <summary>フォルダ追加コマンド：選択フォルダ配下（再帰）の対応画像を一覧へ登録し、スキャン開始</summary>
    Private Async Sub bbiAddFolder_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiAddFolder.ItemClick
        If _isBusy Then Return ' 処理中はフォルダ追加を受け付けない
        Using dlg = New FolderBrowserDialog()
            dlg.Description = "画像が入っているフォルダを選択してください（サブフォルダも含めて読み込みます）"
            dlg.ShowNewFolderButton = False
            If dlg.ShowDialog(Me) <> DialogResult.OK OrElse String.IsNullOrWhiteSpace(dlg.SelectedPath) Then
                Return
            End If
            Await AddAndScanPathsAsync(New String() {dlg.SelectedPath})
        End Using
    End Sub

    ''' <summary>ファイル／フォルダを一覧へ登録し、GPS 位置情報を自動スキャンする（軽量化は実行しない）</summary>
    Private Async Function AddAndScanPathsAsync(rawPaths As IEnumerable(Of String)) As System.Threading.Tasks.Task
        ' Checked again here because several handlers reach this method, and a second add must not
        ' overlap a running one.
        If _isBusy Then Return
        ' 起動直後に別スレッドで完了していなかった場合の保険として、必要なネイティブライブラリのロードを待つ
        If Not _isEngineReady Then
            ' If the engine is still not ready after this synchronous check, the add is dropped
            ' before any busy state is set.
            VerifyMagickEngineOnStartup()
            If Not _isEngineReady Then Return
        End If

        SetBusyState(True, "追加する画像を確認しています...")
        ' No _workCts exists during enumeration, so there is nothing for the cancel button to
        ' cancel yet.
        bbiCancelOptimize.Enabled = False

        ' 既存一覧に登録済みの元パス集合（追加時の重複排除に使用・大文字小文字を無視して比較）
        Dim existingPaths = New HashSet(Of String)(_items.Select(Function(x) x.SourcePath), StringComparer.OrdinalIgnoreCase)

        ' 追加で重いフォルダ列挙は専用スレッドへ逃がして UI をブロックしない
        Dim enumerated As List(Of String) = Await Task.Run(Function() ExifInspectService.ExpandDroppedPaths(rawPaths, existingPaths))

        ' 途中でキャンセル（画面クローズ）された場合は後続の UI 更新を行わない
        If CloseIfRequestedAfterWork() Then Return

        ' Busy state is cleared before the message box, so the form is usable again once it
        ' closes.
        If enumerated.Count = 0 Then
            SetBusyState(False, "追加できる新しい画像はありませんでした。")
            XtraMessageBox.Show(Me,
                "新しく追加できる対応画像ファイル（JPG / PNG / WebP / HEIC / BMP）が見つかりませんでした。" & Environment.NewLine &
                "※すでに対象一覧へ登録済みのファイルや、出力済みの optimized フォルダは自動除外されます。",
                "追加対象なし", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' 新規項目を一覧へ登録（表示は Scanning のまま・完了後に確定更新する）
        Dim newItems As New List(Of ImageItem)(enumerated.Count)
        ' EndUpdate sits in Finally so grid redrawing resumes even if adding an item throws.
        gvImages.BeginUpdate()
        Try
            For Each path In enumerated
                Dim item As New ImageItem(path) With {.Status = ItemProcessStatus.Scanning}
                _items.Add(item)
                newItems.Add(item)
            Next
        Finally
            gvImages.EndUpdate()
        End Try

        ' スキャン結果サマリカードは非表示にし、一覧表示へ戻す
        pnlSummaryCard.Visible = False
        UpdateEmptyOverlayAndHeader()

        ' スキャンのキャンセル用トークン
        _workCts = New CancellationTokenSource()
        ' For example, adding 5 files first shows (0/5).
        SetBusyState(True, String.Format(CultureInfo.InvariantCulture, "プライバシー自動スキャン中... (0/{0})", newItems.Count))
        SetProgressPercent(0)

        ' Created here on the UI thread, so each Report call is delivered back to
        ' OnProgressChanged on that thread.
        Dim progress As IProgress(Of OptimizeProgressInfo) = New Progress(Of OptimizeProgressInfo)(AddressOf OnProgressChanged)
        Dim wasCanceled As Boolean = False
        Dim scanFailed As Boolean = False
        ' スキャン中のコレクション通知をすべて一括抑制する（グリッド全再描画・各行通知を防ぐ）
        SuspendItemChangeNotifications()
        Try
            ' Only newItems is passed, so rows that were already in the list keep their earlier
            ' scan results.
            Await ExifInspectService.InspectBatchAsync(newItems, progress, _workCts.Token)
        Catch oce As OperationCanceledException
            ' キャンセル時は未解析行（Scanning のまま）を後処理でリセットする
        Catch ex As Exception
            ' Marks the run as failed, so the summary uses the interrupted message rather than a
            ' completion message.
            scanFailed = True
            XtraMessageBox.Show(Me, "画像のスキャン中に予期しないエラーが発生しました。" & Environment.NewLine & ex.Message,
                                "スキャンエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' ロックを解除してから通知を再開する
            ResumeItemChangeNotifications()
            ' ----- 例外の有無を問わず必ず実行する後処理 -----
            ' スキャン中断時、解析完了に至らなかった行を「キャンセル」状態にする
            For Each item In newItems
                ' For example, if the scan is canceled after 3 of 5 items, the 2 untouched rows go
                ' from Scanning to Canceled. The same happens after an error.
                If item.Status = ItemProcessStatus.Scanning Then
                    item.Status = ItemProcessStatus.Canceled
                End If
            Next
            If _workCts IsNot Nothing Then
                ' The cancel state is read before the source is disposed and the field is cleared.
                wasCanceled = _workCts.IsCancellationRequested
                _workCts.Dispose()
                _workCts = Nothing
            End If
            ' Clearing busy here makes OnProgressChanged ignore any progress reports still queued.
            SetBusyState(False, Nothing)
            gvImages.RefreshData()
            UpdateEmptyOverlayAndHeader()
            UpdateRowActionStates()
        End Try

        ' 後処理が終わってから閉じる指示があればクリーンに閉じる
        If CloseIfRequestedAfterWork() Then Return

        ' スキャン完了サマリ
        Dim gpsDetected As Integer = newItems.AsEnumerable().Count(Function(x) x.PrivacyRisk = PrivacyRiskLevel.GpsDetected)
        ' An interruption takes priority over the GPS count. For example, 5 added with 2 GPS hits,
        ' then canceled, gives the interrupted message with 5.
        If wasCanceled OrElse scanFailed Then
            ' The count includes unscanned rows, since every new item stays in the list after
            ' cancellation or an error.
            SetStatusMessage(String.Format(CultureInfo.InvariantCulture, "スキャン中断：{0}件を追加しました（未解析の画像あり）", newItems.Count), False, Nothing)
        ElseIf gpsDetected > 0 Then
            ' This is the only branch that passes True to SetStatusMessage, and it shows the GPS
            ' hit count.
            SetStatusMessage(String.Format(CultureInfo.InvariantCulture, "スキャン完了：{0}件追加（⚠ GPS検出 {1}件）", newItems.Count, gpsDetected), True, Nothing)
        Else
            SetStatusMessage(String.Format(CultureInfo.InvariantCulture, "スキャン完了：{0}件追加。「一括軽量化を実行」で変換できます。", newItems.Count), False, Nothing)
        End If
        ' The bar is reset only after the summary message has been set.
        SetProgressPercent(0)
    End Function

    ''' <summary>
    ''' Progress of the scan and the batch. Progress(Of T) calls it on the UI thread: it shows the
    ''' message and percent, and repaints the updated row, since the list's change notifications
    ''' are off during the work. A report still queued when the work has ended is dropped: when the
    ''' work finishes before it is awaited, the code after the Await runs first and has already
    ''' shown the closing status.
    ''' </summary>
    Private Sub OnProgressChanged(info As OptimizeProgressInfo)
        If Not _isBusy Then Return
        SetStatusMessage(info.Message)
        SetProgressPercent(info.Percent)
        ' The grid row is taken as the reported item's position in _items.
        gvImages.RefreshRow(_items.IndexOf(info.UpdatedItem))
    End Sub

    ''' <summary>一括軽量化（変換）実行</summary>
    Private Async Sub bbiRunOptimize_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiRunOptimize.ItemClick
        ' Forwards to StartBatchOptimizeAsync, which carries out the batch conversion.
        Await StartBatchOptimizeAsync()
    End Sub

#End Region

End Class
