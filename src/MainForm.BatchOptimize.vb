' Runs the batch optimization of every listed image from the main form. It checks that the engine
' is ready, that an output folder is set and that the user accepts keeping GPS data. It then hands
' a snapshot of the items to the optimize service and reports progress through OnProgressChanged.
' Item change notifications stay suspended and the form stays busy until the service returns or
' throws. The completion summary is shown afterwards.
Imports System.Globalization
Imports System.Threading
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.XtraGrid
Imports DevExpress.XtraLayout.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Base
Imports WebImagePrivacyOptimizer.Models
Imports WebImagePrivacyOptimizer.Services

Partial Public Class MainForm
    Inherits XtraForm

    Private Async Function StartBatchOptimizeAsync() As Task
        If _isBusy OrElse _items.Count = 0 Then Return
        ' If the engine is not ready, it is verified again once, and the batch aborts if it is
        ' still not ready.
        If Not _isEngineReady Then
            VerifyMagickEngineOnStartup()
            If Not _isEngineReady Then Return
        End If

        Dim options As OptimizeOptions = BuildCurrentOptions()
        ' A custom output folder is required only when output does not go to the source subfolder;
        ' the advanced settings dialog opens so the user can set it.
        If Not options.UseSourceOptimizedSubfolder AndAlso String.IsNullOrWhiteSpace(options.CustomOutputDirectory) Then
            XtraMessageBox.Show(Me,
                           "「指定したフォルダへ保存」が選択されています。詳細設定から保存先フォルダを指定してください。",
                           "保存先フォルダ未指定",
                           MessageBoxButtons.OK,
                           MessageBoxIcon.Warning)
            ShowAdvancedSettingsDialog()
            Return
        End If

        Dim gpsPreCount As Integer = _items.AsEnumerable().Count(Function(x) x.HasGps)
        ' With three GPS images and metadata stripping off, the user is asked once, and any answer
        ' other than Yes cancels.
        If Not options.StripMetadata AndAlso gpsPreCount > 0 Then
            If XtraMessageBox.Show(Me,
                                   String.Format(CultureInfo.InvariantCulture, "GPS位置情報を含む画像が {0}件 検出されていますが、「GPS・EXIF完全削除」がOFFになっています。" & Environment.NewLine & "位置情報を残したまま変換を続行しますか？", gpsPreCount),
                                   "プライバシー保護の確認",
                                   MessageBoxButtons.YesNo,
                                   MessageBoxIcon.Warning) <> DialogResult.Yes Then
                Return
            End If
        End If

        ' Results from the previous run are cleared so a stale summary or folder cannot be opened
        ' during this run.
        pnlSummaryCard.Visible = False
        _lastSummary = Nothing
        _lastOutputDirectory = String.Empty
        bbiOpenLastOutputFolder.Enabled = False

        ' The batch works on a copy of the list, so later list edits do not change this run.
        Dim targetItems = _items.ToList()
        _workCts = New CancellationTokenSource()
        SetBusyState(True, String.Format(CultureInfo.InvariantCulture, "一括軽量化を開始しています... (0/{0})", targetItems.Count))
        SetProgressPercent(0)
        ' Progress is created here on the UI thread, so OnProgressChanged runs on the UI thread
        ' and can update controls directly.
        Dim progress As IProgress(Of OptimizeProgressInfo) = New Progress(Of OptimizeProgressInfo)(AddressOf OnProgressChanged)
        Dim summary As BatchOptimizeSummary = Nothing

        SuspendItemChangeNotifications()
        Try
            Try
                summary = Await _optimizeService.OptimizeBatchAsync(targetItems, options, progress, _workCts.Token)
            Catch ex As Exception
                XtraMessageBox.Show(Me,
                                "一括処理中に予期しないエラーが発生しました。" & Environment.NewLine & ex.Message,
                                "処理エラー",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
            End Try
        Finally
            ' This cleanup runs even after an error, which re-enables the UI and drops the token.
            ResumeItemChangeNotifications()
            If _workCts IsNot Nothing Then
                _workCts.Dispose()
                _workCts = Nothing
            End If
            SetBusyState(False, Nothing)
            gvImages.RefreshData()
            UpdateEmptyOverlayAndHeader()
            UpdateRowActionStates()
        End Try

        If CloseIfRequestedAfterWork() Then Return
        ' The summary stays Nothing when the service throws, so the summary is skipped.
        If summary Is Nothing Then Return
        ShowCompletionSummary(summary)
    End Function

End Class
