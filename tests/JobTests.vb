Imports System.IO
Imports ImageMagick
Imports WebImagePrivacyOptimizer.Models
Imports WebImagePrivacyOptimizer.Services

''' <summary>
''' One test a job of the program (see JOBS.md), each driving the real forms the way a user does:
''' menu and toolbar items, drops, keys and clicks on the grid, and the dialogs answered.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' Rebuilds the list on every call from the DataGridView inside grdImages. Its RowCount gives
    ''' the handles 0 to n-1, and gvImages.GetRow turns each handle into its ImageItem. The result
    ''' is a snapshot that must be fetched again after the list changes.
    ''' </summary>
    Private Shared Function Rows(form As MainForm) As List(Of ImageItem)
        Return Enumerable.Range(0, form.grdImages.Controls.OfType(Of DataGridView)().First().RowCount) _
            .Select(Function(h) DirectCast(form.gvImages.GetRow(h), ImageItem)).ToList()
    End Function

    ''' <summary>
    ''' The same DataGridView that Rows reads, returned so tests can select rows and raise key and
    ''' mouse events on it.
    ''' </summary>
    Private Shared Function Grid(form As MainForm) As DataGridView
        Return form.grdImages.Controls.OfType(Of DataGridView)().First()
    End Function

    ''' <summary>
    ''' The status bar's message caption, which most tests read to learn the outcome of a scan or
    ''' batch.
    ''' </summary>
    Private Shared Function Status(form As MainForm) As String
        Return form.bsiStatusMessage.Caption
    End Function

    ''' <summary>Drops the paths on the list and waits for the scan to end.</summary>
    Private Shared Sub DropAndScan(form As MainForm, ParamArray paths As String())
        ' Files are dropped on pnlGridContainer, the panel around the grid.
        UiTestHost.DropFiles(form.pnlGridContainer, paths)
        WaitForScan(form)
    End Sub

    ''' <summary>Waits until the rows are scanned and the form takes commands again.</summary>
    Private Shared Sub WaitForScan(form As MainForm)
        ' All three must hold: at least one row, the Add images command enabled again, and no row
        ' still Scanning. An empty list never passes, so a drop that adds nothing has to wait on
        ' something else, as the duplicate drop below does.
        UiTestHost.PumpUntil(Function() Rows(form).Count > 0 AndAlso UiTestHost.FindItem(form, "画像を追加").Enabled AndAlso
                                        Rows(form).All(Function(r) r.Status <> ItemProcessStatus.Scanning))
    End Sub

    ''' <summary>Selects one row the way a click does: focus and selection on that row only.</summary>
    Private Shared Sub SelectRow(form As MainForm, rowHandle As Integer)
        ' ClearSelection comes first so the earlier selection does not stay alongside the new row.
        ' Setting CurrentCell moves the focus, and DoEvents lets the form handle the selection
        ' change before the caller acts on it.
        Dim view = Grid(form)
        view.ClearSelection()
        view.CurrentCell = view.Rows(rowHandle).Cells(0)
        view.Rows(rowHandle).Selected = True
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Clicks Run batch optimization and pumps messages until the summary card shows or the status
    ''' mentions 中断. The return value is true only when the batch reached its summary.
    ''' </summary>
    Private Shared Function RunBatch(form As MainForm) As Boolean
        UiTestHost.FindItem(form, "一括軽量化を実行").PerformClick()
        UiTestHost.PumpUntil(Function() form.pnlSummaryCard.Visible OrElse Status(form).Contains("中断"))
        Return form.pnlSummaryCard.Visible
    End Function

    ''' <summary>Puts a stand-in explorer.exe that records its arguments first on PATH.</summary>
    Private Shared Function RecordExplorerCalls(folder As String) As String
        Dim binFolder = Path.Combine(folder, "bin")
        Directory.CreateDirectory(binFolder)
        Dim logPath = Path.Combine(folder, "explorer.log")
        Dim script = Path.Combine(binFolder, "explorer.exe")
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ""$*"" >> '" & logPath & "'" & vbLf)
        Process.Start("chmod", "+x """ & script & """").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", binFolder & ":" & Environment.GetEnvironmentVariable("PATH"))
        Return logPath
    End Function

    ''' <summary>
    ''' The script runs in its own process, so the log is polled until it has text; Trim drops the
    ''' newline that echo adds.
    ''' </summary>
    Private Shared Function ReadWhenWritten(logPath As String) As String
        UiTestHost.PumpUntil(Function() File.Exists(logPath) AndAlso File.ReadAllText(logPath).Length > 0)
        Return File.ReadAllText(logPath).Trim()
    End Function

    <Fact>
    Public Sub StartShowsTheReadyWindowWithMenusToolbarsStatusBarAndDropOverlay()
        UiTestHost.Run(
            Sub(folder)
                Dim form = UiTestHost.ShowMainForm()
                ' Each top-level menu must exist exactly once; the main commands below appear
                ' twice because the menu and the toolbar both carry them.
                For Each menuCaption In {"ファイル(&F)", "編集(&E)", "実行(&R)", "ヘルプ(&H)"}
                    Assert.Single(UiTestHost.FindItems(form, menuCaption))
                Next
                ' Menu and toolbar both show the main commands.
                Assert.Equal(2, UiTestHost.FindItems(form, "画像を追加").Count)
                Assert.Equal(2, UiTestHost.FindItems(form, "一括軽量化を実行").Count)
                Assert.StartsWith("準備完了：", Status(form))
                ' With an empty list the drop overlay is shown and the header count is zero. The
                ' splitter's left panel is 230 to 260 pixels wide, and the batch command is off
                ' because there is nothing to convert.
                Assert.True(form.pnlDropOverlay.Visible)
                Assert.Equal("投入画像: 0件", form.lblHeaderCount.Text)
                Assert.InRange(form.splitMain.Panel1.Width, 230, 260)
                Assert.False(UiTestHost.FindItem(form, "一括軽量化を実行").Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub AddImagesScansTheChosenFilesAndLeavesOutOnesAlreadyListed()
        UiTestHost.Run(
            Sub(folder)
                Using images As New TestImages()
                    Dim gpsPhoto = images.Make("gps.jpg", setup:=AddressOf TestImages.AddGps)
                    Dim plain = images.Make("plain.png")
                    Dim form = UiTestHost.ShowMainForm()
                    ' One dialog answer holds both paths, each in quotes and separated by a space.
                    ' It is queued before the click so the file dialog that the click opens can
                    ' take it.
                    UiTestHost.FileDialogAnswers.Enqueue("""" & gpsPhoto & """ """ & plain & """")
                    UiTestHost.FindItem(form, "画像を追加").PerformClick()
                    WaitForScan(form)

                    Assert.Equal({"gps.jpg", "plain.png"}, Rows(form).Select(Function(r) r.FileName).OrderBy(Function(n) n).ToArray())
                    Dim gpsRow = Rows(form).Single(Function(r) r.FileName = "gps.jpg")
                    ' The GPS badge, the header alert and the status all count the one GPS photo
                    ' among the two added.
                    Assert.Equal("GPS位置情報あり（要削除）", gpsRow.PrivacyBadgeText)
                    Assert.Equal("400 × 300", gpsRow.ResolutionText)
                    Assert.Equal("安全（メタデータなし）", Rows(form).Single(Function(r) r.FileName = "plain.png").PrivacyBadgeText)
                    Assert.Equal("⚠ GPS位置情報検出: 1件（要削除）", form.lblHeaderGpsAlert.Text)
                    Assert.Equal("スキャン完了：2件追加（⚠ GPS検出 1件）", Status(form))
                    Assert.False(form.pnlDropOverlay.Visible)

                    ' The same file again adds nothing and says so.
                    UiTestHost.DropFiles(form.pnlGridContainer, gpsPhoto)
                    ' No row is added, so WaitForScan would return at once. Instead the test waits
                    ' for the message box captioned 追加対象なし; MessageBoxTexts holds each box as
                    ' caption, '|' and text.
                    UiTestHost.PumpUntil(Function() UiTestHost.MessageBoxTexts.Any(Function(t) t.StartsWith("追加対象なし|")))
                    Assert.Equal(2, Rows(form).Count)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub AddFolderTakesEveryImageBelowItButNotTheOptimizedFolders()
        UiTestHost.Run(
            Sub(folder)
                Using images As New TestImages()
                    ' Below the chosen folder are a.jpg, trip/b.webp, an optimized folder and a
                    ' trip/Optimized folder each holding a WebP, and a text file. Only the first
                    ' two are expected in the list, so output folders are left out in either
                    ' letter case and non-images are ignored.
                    images.Make("a.jpg")
                    images.Make(Path.Combine("trip", "b.webp"))
                    images.Make(Path.Combine("optimized", "a.webp"))
                    images.Make(Path.Combine("trip", "Optimized", "b.webp"))
                    images.MakeFile("notes.txt", {1, 2, 3})
                    Dim form = UiTestHost.ShowMainForm()
                    UiTestHost.FileDialogAnswers.Enqueue(images.Folder)
                    UiTestHost.FindItem(form, "フォルダを追加").PerformClick()
                    WaitForScan(form)

                    Assert.Equal({Path.Combine(images.Folder, "a.jpg"), Path.Combine(images.Folder, "trip", "b.webp")},
                                 Rows(form).Select(Function(r) r.SourcePath).OrderBy(Function(p) p).ToArray())
                    Assert.Equal("スキャン完了：2件追加。「一括軽量化を実行」で変換できます。", Status(form))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub DropAddsFilesAndFoldersAndIsRefusedWhileBusy()
        UiTestHost.Run(
            Sub(folder)
                Using images As New TestImages()
                    Dim photo = images.Make("photo.jpg")
                    images.Make(Path.Combine("more", "second.png"))
                    Dim form = UiTestHost.ShowMainForm()
                    ' A FileDrop drag with no key state, at 0,0, that allows every effect and
                    ' starts at None. While the form is idle the handler is expected to offer
                    ' Copy.
                    Dim dragEnter As New DragEventArgs(New DataObject(DataFormats.FileDrop, {photo}), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
                    UiTestHost.Raise(form.grdImages, "OnDragEnter", dragEnter)
                    Assert.Equal(DragDropEffects.Copy, dragEnter.Effect)

                    ' photo is dropped twice beside the folder holding second.png, so two rows
                    ' mean the duplicate in the same drop was taken once.
                    DropAndScan(form, photo, Path.Combine(images.Folder, "more"), photo)
                    Assert.Equal(2, Rows(form).Count)
                    Assert.StartsWith("スキャン完了：2件追加。", Status(form))

                    ' While the batch runs, the same drag must be refused with None. The wait for
                    ' the summary card lets the batch finish before the test ends.
                    UiTestHost.FindItem(form, "一括軽量化を実行").PerformClick()
                    Dim busyEnter As New DragEventArgs(New DataObject(DataFormats.FileDrop, {photo}), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
                    UiTestHost.Raise(form.grdImages, "OnDragEnter", busyEnter)
                    Assert.Equal(DragDropEffects.None, busyEnter.Effect)
                    UiTestHost.PumpUntil(Function() form.pnlSummaryCard.Visible)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub BatchOptimizeWritesResizedStrippedCopiesAndShowsTheSummary()
        UiTestHost.Run(
            Sub(folder)
                Using images As New TestImages()
                    ' A 1600×1000 JPEG with GPS and a 640×480 PNG; with the 1200 px preset only
                    ' the first is expected to shrink.
                    Dim wide = images.Make("wide.jpg", 1600, 1000, AddressOf TestImages.AddGps)
                    Dim small = images.Make("small.png", 640, 480)
                    Dim form = UiTestHost.ShowMainForm()
                    DropAndScan(form, wide, small)
                    form.cboResizePreset.SelectedIndex = 2 ' 横幅 1200px
                    Assert.True(RunBatch(form))
                    Assert.StartsWith("処理完了：2件中 2件成功（", Status(form))

                    ' Output goes to an optimized folder beside the sources, with .webp names.
                    ' Re-inspecting it shows the GPS gone and 1600 cut to 1200.
                    Dim outputFolder = Path.Combine(images.Folder, "optimized")
                    Dim wideOut = ExifInspectService.InspectImage(Path.Combine(outputFolder, "wide.webp"))
                    Assert.Equal("WEBP", wideOut.DetectedFormat)
                    Assert.Equal(1200, wideOut.OriginalWidth)
                    Assert.False(wideOut.HasGps)
                    ' Smaller images are not enlarged.
                    Assert.Equal(640, ExifInspectService.InspectImage(Path.Combine(outputFolder, "small.webp")).OriginalWidth)

                    ' After success every row is Completed and the GPS row's status notes the
                    ' removal. The summary counts one GPS removal and names the folder, the
                    ' progress bar is full and the open-folder button is on.
                    Assert.All(Rows(form), Sub(r) Assert.Equal(ItemProcessStatus.Completed, r.Status))
                    Assert.Equal("完了（GPS削除済）", Rows(form).Single(Function(r) r.FileName = "wide.jpg").StatusText)
                    Assert.EndsWith("・GPS削除 1件", form.lblSummaryHeadline.Text)
                    Assert.Contains("保存先: " & outputFolder, form.lblSummaryDetail.Text)
                    Assert.Equal(100, form.beiProgress.EditValue)
                    Assert.True(form.btnOpenOutputFolder.Enabled)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub CancelStopsAfterTheRunningImageAndCloseWaitsForTheWorkToEnd()
        UiTestHost.Run(
            Sub(folder)
                Using images As New TestImages()
                    ' Eight 800×600 JPEGs converted to AVIF give a batch long enough for the
                    ' cancel to land while an image is running.
                    Dim paths = Enumerable.Range(1, 8).Select(Function(i) images.Make("p" & i & ".jpg", 800, 600)).ToArray()
                    Dim form = UiTestHost.ShowMainForm()
                    DropAndScan(form, paths)
                    form.cboOutputFormat.SelectedIndex = 1 ' AVIF, the slowest

                    UiTestHost.FindItem(form, "一括軽量化を実行").PerformClick()
                    UiTestHost.PumpUntil(Function() Status(form).StartsWith("変換中"))
                    ' More than one item is captioned キャンセル, so the toolbar button is picked by
                    ' type.
                    UiTestHost.FindItems(form, "キャンセル").First(Function(i) TypeOf i Is ToolStripButton).PerformClick()
                    UiTestHost.PumpUntil(Function() form.pnlSummaryCard.Visible)
                    Assert.StartsWith("処理を途中でキャンセルしました", form.lblSummaryCaption.Text)
                    ' Some images finished, at least one was canceled and none failed. The exact
                    ' split depends on timing, so only the shape of the line is fixed.
                    Assert.Matches("^キャンセル中断：成功 \d件 / キャンセル [1-8]件 / 失敗 0件$", Status(form))
                    Assert.Contains(Rows(form), Function(r) r.Status = ItemProcessStatus.Canceled)

                    ' Closing while busy asks, then closes once the running image is done.
                    UiTestHost.MessageBoxAnswer = DialogResult.Yes
                    UiTestHost.FindItem(form, "一括軽量化を実行").PerformClick()
                    UiTestHost.PumpUntil(Function() Status(form).StartsWith("変換中"))
                    ' Close right after the batch restarts. The form is expected to stay alive
                    ' until the running image ends, and the Yes answer set above accepts the close
                    ' confirmation. That confirmation is the only box of the whole test, so the
                    ' earlier cancel showed none.
                    form.Close()
                    Assert.False(form.IsDisposed)
                    UiTestHost.PumpUntil(Function() form.IsDisposed)
                    Assert.Equal({"終了確認"}, UiTestHost.MessageBoxTexts.Select(Function(t) t.Split("|"c)(0)).ToArray())
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub OutputSettingsChangeTheHintQualityLabelAndWidthBox()
        UiTestHost.Run(
            Sub(folder)
                Dim form = UiTestHost.ShowMainForm()
                ' Index 1 is AVIF, as in the cancel test. The caption grades quality by value (92
                ' very high, 64 lightest). Index 3 is lossless and turns the slider off, and only
                ' preset 4 enables the custom width box.
                form.cboOutputFormat.SelectedIndex = 1
                Assert.Equal("次世代の超軽量形式（変換はやや低速）。", form.lblFormatHint.Text)
                form.trkQuality.Value = 92
                Assert.Equal("画質: 92%（超高画質）", form.lblQualityCaption.Text)
                form.trkQuality.Value = 64
                Assert.Equal("画質: 64%（最軽量）", form.lblQualityCaption.Text)
                form.cboOutputFormat.SelectedIndex = 3
                Assert.False(form.trkQuality.Enabled)
                Assert.Equal("画質: 可逆圧縮（劣化なし）", form.lblQualityCaption.Text)
                form.cboResizePreset.SelectedIndex = 4
                Assert.True(form.spnCustomWidth.Enabled)
                form.cboResizePreset.SelectedIndex = 1
                Assert.False(form.spnCustomWidth.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub AdvancedSettingsApplyOnOkOnlyAndKeepingGpsAsksFirst()
        UiTestHost.Run(
            Sub(folder)
                Using images As New TestImages()
                    Dim photo = images.Make("gps.jpg", setup:=AddressOf TestImages.AddGps)
                    Dim form = UiTestHost.ShowMainForm()
                    DropAndScan(form, photo)
                    ' Unticks Strip metadata in the open SettingsDialog and clicks the named
                    ' button. The dialog actions are queued before the click that opens the dialog
                    ' and are used in order.
                    Dim untick = Sub(dialog As Form, button As String)
                                     DirectCast(dialog, SettingsDialog).chkStripMetadata.Checked = False
                                     UiTestHost.FindButton(dialog, button).PerformClick()
                                 End Sub
                    UiTestHost.DialogActions.Enqueue(Sub(d) untick(d, "キャンセル"))
                    UiTestHost.FindItem(form, "詳細設定...").PerformClick()
                    Dim stillStripping As Boolean
                    UiTestHost.DialogActions.Enqueue(
                        Sub(d)
                            stillStripping = DirectCast(d, SettingsDialog).chkStripMetadata.Checked
                            untick(d, "OK")
                        End Sub)
                    ' The first dialog, opened from the 詳細設定... item, was cancelled. The second,
                    ' from the item captioned 詳細設定 without dots, reads the box before unticking,
                    ' so True here shows that Cancel kept the old setting. Its OK then applies the
                    ' unticked state.
                    UiTestHost.FindItem(form, "詳細設定").PerformClick()
                    Assert.True(stillStripping)

                    ' With stripping off, the batch asks the privacy question first. Answering Yes
                    ' lets it run, and the output keeps its GPS.
                    UiTestHost.MessageBoxAnswer = DialogResult.Yes
                    Assert.True(RunBatch(form))
                    Assert.Contains(UiTestHost.MessageBoxTexts, Function(t) t.StartsWith("プライバシー保護の確認|"))
                    Assert.True(ExifInspectService.InspectImage(Path.Combine(images.Folder, "optimized", "gps.webp")).HasGps)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub RemoveAndClearTakeRowsOffTheListAndLeaveTheFiles()
        UiTestHost.Run(
            Sub(folder)
                Using images As New TestImages()
                    Dim paths = {images.Make("a.jpg"), images.Make("b.jpg"), images.Make("c.jpg")}
                    Dim form = UiTestHost.ShowMainForm()
                    DropAndScan(form, paths)
                    ' The row is captured before Delete so the assertion checks that this item,
                    ' not just any one, left the list.
                    Dim removed = Rows(form)(1)
                    SelectRow(form, 1)
                    ' Delete on the grid is expected to remove the row that SelectRow selected and
                    ' update the header count.
                    UiTestHost.Raise(Grid(form), "OnKeyDown", New KeyEventArgs(Keys.Delete))
                    Assert.DoesNotContain(removed, Rows(form))
                    Assert.Equal(2, Rows(form).Count)
                    Assert.StartsWith("投入画像: 2件", form.lblHeaderCount.Text)

                    ' The toolbar button is chosen by type among the items captioned クリア.
                    ' Afterwards the list is empty, the overlay returns and the three source files
                    ' remain on disk.
                    UiTestHost.FindItems(form, "クリア").First(Function(i) TypeOf i Is ToolStripButton).PerformClick()
                    Assert.Empty(Rows(form))
                    Assert.True(form.pnlDropOverlay.Visible)
                    Assert.All(paths, Sub(p) Assert.True(File.Exists(p)))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub RowCommandsFollowTheFocusedRowAndCopyOpenAndAskBeforeTheMap()
        UiTestHost.Run(
            Sub(folder)
                Using images As New TestImages()
                    Dim gpsPhoto = images.Make("gps.jpg", setup:=AddressOf TestImages.AddGps)
                    Dim plain = images.Make("plain.jpg")
                    Dim explorerLog = RecordExplorerCalls(folder)
                    Dim form = UiTestHost.ShowMainForm()
                    DropAndScan(form, gpsPhoto, plain)
                    ' On the plain row, the Apps key opens the context menu. Commands that need
                    ' GPS or a converted file are off, while opening the source's location stays
                    ' on.
                    SelectRow(form, Rows(form).FindIndex(Function(r) r.SourcePath = plain))
                    UiTestHost.Raise(Grid(form), "OnKeyDown", New KeyEventArgs(Keys.Apps))
                    Dim contextMenu = UiTestHost.OpenContextMenu(form)
                    Assert.False(UiTestHost.FindItem(contextMenu, "GPS座標をコピー").Enabled)
                    Assert.False(UiTestHost.FindItem(contextMenu, "変換後の画像を開く").Enabled)
                    Assert.True(UiTestHost.FindItem(contextMenu, "エクスプローラーで元ファイルの場所を開く").Enabled)
                    contextMenu.Close()

                    SelectRow(form, Rows(form).FindIndex(Function(r) r.SourcePath = gpsPhoto))
                    ' With the GPS row focused, the copy commands put the coordinates on the
                    ' clipboard as latitude, longitude with six decimals, and the path as given.
                    UiTestHost.FindItem(form, "GPS座標をコピー").PerformClick()
                    Assert.Equal("35.675000, 139.758333", Clipboard.GetText())
                    UiTestHost.FindItem(form, "ファイルパスをコピー").PerformClick()
                    Assert.Equal(gpsPhoto, Clipboard.GetText())
                    UiTestHost.Raise(Grid(form), "OnKeyDown", New KeyEventArgs(Keys.Apps))
                    UiTestHost.FindItem(UiTestHost.OpenContextMenu(form), "エクスプローラーで元ファイルの場所を開く").PerformClick()
                    ' explorer.exe receives "/select," followed by the path, which Windows
                    ' Explorer reads as opening the folder with that file selected.
                    Assert.Equal("/select," & gpsPhoto, ReadWhenWritten(explorerLog))

                    ' Answering No to the confirmation keeps the map from opening, and that
                    ' confirmation is the only box the test saw.
                    UiTestHost.MessageBoxAnswer = DialogResult.No
                    UiTestHost.FindItem(form, "地図でGPS位置を確認（Googleマップ）").PerformClick()
                    Assert.Equal({"位置情報の送信を確認"}, UiTestHost.MessageBoxTexts.Select(Function(t) t.Split("|"c)(0)).ToArray())
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClickShowsTheRowsMetadataDetail()
        UiTestHost.Run(
            Sub(folder)
                Using images As New TestImages()
                    ' The EXIF carries S and W references and model X100, so the detail must show
                    ' both coordinates negative, the camera and which profiles exist.
                    Dim photo = images.Make("gps.jpg", setup:=Sub(i)
                                                                 Dim exif = TestImages.GpsExif("S", "W")
                                                                 exif.SetValue(ExifTag.Model, "X100")
                                                                 i.SetProfile(exif)
                                                             End Sub)
                    Dim form = UiTestHost.ShowMainForm()
                    DropAndScan(form, photo)
                    ' A double-click on the selected row shows the detail as a message box
                    ' captioned 画像メタデータ・診断詳細, whose text opens with the file section.
                    SelectRow(form, 0)
                    UiTestHost.Raise(Grid(form), "OnDoubleClick", EventArgs.Empty)
                    ' Single fails if any other box appeared, so the double-click must show only
                    ' the detail.
                    Dim detail = UiTestHost.MessageBoxTexts.Single()
                    Assert.StartsWith("画像メタデータ・診断詳細|【ファイル情報】", detail)
                    Assert.Contains("形式 / 解像度: JPEG / 400 × 300", detail)
                    Assert.Contains("GPS座標（10進）: -35.675000, -139.758333", detail)
                    Assert.Contains("撮影機種: X100", detail)
                    Assert.Contains("EXIF: あり / IPTC: なし / XMP: なし", detail)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub OpenLastOutputFolderShowsTheBatchsFolderInExplorer()
        UiTestHost.Run(
            Sub(folder)
                Using images As New TestImages()
                    Dim photo = images.Make("photo.jpg")
                    Dim explorerLog = RecordExplorerCalls(folder)
                    Dim form = UiTestHost.ShowMainForm()
                    ' Before any batch there is no output folder, so the command is off. After one
                    ' batch it hands the optimized folder to explorer.exe with no /select.
                    Assert.False(UiTestHost.FindItem(form, "出力フォルダを開く").Enabled)
                    DropAndScan(form, photo)
                    Assert.True(RunBatch(form))
                    UiTestHost.FindItem(form, "出力フォルダを開く").PerformClick()
                    Assert.Equal(Path.Combine(images.Folder, "optimized"), ReadWhenWritten(explorerLog))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub HelpShowsTheAboutBoxAndReportsWhenNoBrowserOpensALink()
        UiTestHost.Run(
            Sub(folder)
                Dim form = UiTestHost.ShowMainForm()
                Dim versionText As String = Nothing
                Dim aboutPlace As Point
                ' The action runs when the about box opens. It records the version text and the
                ' position, then closes the box with 閉じる.
                UiTestHost.DialogActions.Enqueue(
                    Sub(about)
                        versionText = DirectCast(about, AboutForm).lblVersion.Text
                        aboutPlace = about.Location
                        UiTestHost.FindButton(about, "閉じる").PerformClick()
                    End Sub)
                UiTestHost.FindItem(form, "バージョン情報").PerformClick()
                Assert.Matches("^バージョン \d+\.\d+\.\d+$", versionText)
                ' The version has three dotted numbers, and the box sits 80 pixels right of and
                ' below the main form's corner.
                Assert.Equal(New Point(form.Left + 80, form.Top + 80), aboutPlace)

                ' This machine has no browser: the program's own error box shows.
                UiTestHost.FindItem(form, "オンラインマニュアル").PerformClick()
                Assert.Contains(UiTestHost.MessageBoxTexts, Function(t) t.StartsWith("リンク起動エラー|"))
            End Sub)
    End Sub

    <Fact>
    Public Sub WindowPlaceIsSavedOnCloseAndRestoredOnTheNextStart()
        UiTestHost.Run(
            Sub(folder)
                Dim first = UiTestHost.ShowMainForm()
                ' DoEvents lets the new bounds take effect before Close. Close writes
                ' window_state.xml under the appdata folder inside the test folder, and the next
                ' form reads it back.
                first.Bounds = New Rectangle(120, 90, 1000, 760)
                Application.DoEvents()
                first.Close()
                Assert.True(File.Exists(Path.Combine(folder, "appdata", "WELDALIA", "WebImagePrivacyOptimizer", "window_state.xml")))

                Dim second = UiTestHost.ShowMainForm()
                ' The same rectangle is restored, and the splitter keeps the width range it had on
                ' the first start.
                Assert.Equal(New Rectangle(120, 90, 1000, 760), second.Bounds)
                Assert.InRange(second.splitMain.Panel1.Width, 230, 260)
            End Sub)
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindowThroughTheClosingChecks()
        UiTestHost.Run(
            Sub(folder)
                Dim form = UiTestHost.ShowMainForm()
                ' Exit is expected to go through the normal closing path: the form is disposed and
                ' the window state file is written, as on Close.
                UiTestHost.FindItem(form, "終了(&X)").PerformClick()
                UiTestHost.PumpUntil(Function() form.IsDisposed)
                Assert.True(File.Exists(Path.Combine(folder, "appdata", "WELDALIA", "WebImagePrivacyOptimizer", "window_state.xml")))
            End Sub)
    End Sub
End Class

''' <summary>The settings dialog's rule for a chosen destination folder.</summary>
Public Class SettingsDialogRuleTests

    <Fact>
    Public Sub OkRefusesACustomDestinationWithoutAFolderAndOffersThePicker()
        UiTestHost.Run(
            Sub(folder)
                ' UseSourceOptimizedSubfolder is False and no custom folder is set. The first OK
                ' is refused with the 保存先フォルダ未指定 box and the DialogResult stays None. The picker
                ' opened by the refusal takes the queued answer and shows it on
                ' btnEditOutputFolder.
                Dim dialog As New SettingsDialog(New OptimizeOptions With {.UseSourceOptimizedSubfolder = False})
                dialog.Show()
                UiTestHost.FileDialogAnswers.Enqueue(folder)
                UiTestHost.FindButton(dialog, "OK").PerformClick()
                Assert.Equal({"保存先フォルダ未指定"}, UiTestHost.MessageBoxTexts.Select(Function(t) t.Split("|"c)(0)).ToArray())
                Assert.Equal(DialogResult.None, dialog.DialogResult)
                Assert.Equal(folder, dialog.btnEditOutputFolder.Text)

                ' With a folder now chosen, OK closes the dialog and ResultOptions carries the
                ' custom destination.
                UiTestHost.FindButton(dialog, "OK").PerformClick()
                Assert.Equal(DialogResult.OK, dialog.DialogResult)
                Assert.False(dialog.ResultOptions.UseSourceOptimizedSubfolder)
                Assert.Equal(folder, dialog.ResultOptions.CustomOutputDirectory)
            End Sub)
    End Sub
End Class
