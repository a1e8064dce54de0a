' Converts a batch of image files with ImageMagick. Along the way it can remove metadata, shrink
' images to a maximum width, and re-encode them into a chosen or source-derived format under a
' unique output file name. OptimizeBatchAsync starts one task per item, and a semaphore limits how
' many run at once. Each task calls ProcessSingleImage, which updates the item and adds to a
' shared summary while holding summaryLock. Output names are claimed through ReserveSafeOutputPath
' under _pathReserveLock in a per-batch set, so two workers in one batch cannot claim the same
' path. Progress is reported once per item, whether it succeeded, failed or was canceled.
Imports System.Diagnostics
Imports System.Globalization
Imports System.IO
Imports ImageMagick
Imports WebImagePrivacyOptimizer.Models

Namespace Services
Public Class MediaOptimizeService
    ''' <summary>
    ''' Makes the check-then-add in ReserveSafeOutputPath atomic across worker threads, so two items
    ''' with the same base name cannot both claim one candidate path.
    ''' </summary>
    Private ReadOnly _pathReserveLock As New Object

    ''' <summary>
    ''' Null arguments throw synchronously, before any task exists. Every other problem, such as a
    ''' missing custom folder, surfaces through the returned task. Per-item failures never fault the
    ''' task; they are counted in the summary instead.
    ''' </summary>
    Public Function OptimizeBatchAsync(items As IReadOnlyList(Of ImageItem), options As OptimizeOptions, progress As IProgress(Of OptimizeProgressInfo), cancellationToken As Threading.CancellationToken) As Task(Of BatchOptimizeSummary)
        If items Is Nothing Then
            Throw New ArgumentNullException(NameOf(items))
        End If
        If options Is Nothing Then
            Throw New ArgumentNullException(NameOf(options))
        End If

        ' Workers read only optionsCopy, never the caller's options object, for the whole batch.
        Dim optionsCopy = options.Clone()
        Return Task.Run(Async Function() As Task(Of BatchOptimizeSummary)
                            MagickNativeLoader.Configure()

                            Dim stopwatch = Diagnostics.Stopwatch.StartNew()
                            Dim summary As New BatchOptimizeSummary() With {.TotalCount = items.Count}

                            ' An empty list returns a summary with all counts zero and no output
                            ' directory.
                            If items.Count = 0 Then
                                stopwatch.Stop()
                                summary.Elapsed = stopwatch.Elapsed
                                Return summary
                            End If

                            ' Writing to one shared folder requires that folder to be set.
                            ' Throwing here faults the batch before any item's status changes.
                            If Not optionsCopy.UseSourceOptimizedSubfolder Then
                                If String.IsNullOrWhiteSpace(optionsCopy.CustomOutputDirectory) Then
                                    Throw New InvalidOperationException("保存先フォルダが指定されていません。")
                                End If
                                Directory.CreateDirectory(optionsCopy.CustomOutputDirectory)
                            End If

                            ' Both sets compare paths case-insensitively, so "A.webp" and "a.webp"
                            ' count as one path. outputDirSet only gains entries from successful
                            ' items.
                            Dim reservedPaths = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                            Dim outputDirSet = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                            Dim summaryLock As New Object
                            Dim degreeOfParallelism = ResolveDegreeOfParallelism(optionsCopy)
                            Dim processedCount = 0

                            ' All tasks are created at once, but each waits on the semaphore, so
                            ' at most degreeOfParallelism images are decoded at the same time.
                            Using semaphore As New Threading.SemaphoreSlim(degreeOfParallelism, degreeOfParallelism)
                                Dim tasks As New List(Of Task)(items.Count)
                                For Each item In items
                                    ' Passing the token to Task.Run means a task not yet started
                                    ' when cancellation arrives never runs its body. Such an item
                                    ' gets no status change and no progress report, and
                                    ' Task.WhenAll then throws the cancellation handled below.
                                    tasks.Add(Task.Run(Async Function() As Task
                                                           Dim acquired As Boolean = False
                                                           Try
                                                               Try
                                                                   ' If the wait itself is canceled, acquired stays
                                                                   ' False, so the Finally block does not release a
                                                                   ' slot this task never took.
                                                                   Await semaphore.WaitAsync(cancellationToken).ConfigureAwait(False)
                                                                   acquired = True
                                                                   ' Checked again because the wait for a slot can be
                                                                   ' long, and cancellation may arrive between
                                                                   ' acquiring it and starting work.
                                                                   cancellationToken.ThrowIfCancellationRequested()

                                                                   ProcessSingleImage(item, optionsCopy, reservedPaths, outputDirSet, summary, summaryLock, cancellationToken)
                                                               Catch ex As OperationCanceledException
                                                                   item.Status = ItemProcessStatus.Canceled
                                                                   SyncLock summaryLock
                                                                       summary.CanceledCount += 1
                                                                       summary.WasCanceled = True
                                                                   End SyncLock
                                                               End Try
                                                           Finally
                                                               If acquired Then
                                                                   semaphore.Release()
                                                               End If
                                                               ' Interlocked gives each finishing task a distinct
                                                               ' count. With three items finishing together, the
                                                               ' reports carry 1, 2 and 3 in some order, even if
                                                               ' they arrive out of order.
                                                               Dim currentCount As Integer = Threading.Interlocked.Increment(processedCount)

                                                               If progress IsNot Nothing Then
                                                                   progress.Report(New OptimizeProgressInfo() With {
                                                                       .CompletedCount = currentCount,
                                                                       .TotalCount = items.Count,
                                                                       .CurrentFileName = item.FileName,
                                                                       .UpdatedItem = item,
                                                                       .Message = String.Format(CultureInfo.InvariantCulture, "変換中: {0} ({1}/{2})", item.FileName, currentCount, items.Count)
                                                                   })
                                                               End If
                                                           End Try
                                                       End Function, cancellationToken))
                                Next

                                Try
                                    ' Waits for every item to finish. Item failures are already
                                    ' absorbed, so only task-level cancellation is expected here.
                                    Await Task.WhenAll(tasks).ConfigureAwait(False)
                                Catch ex As OperationCanceledException
                                    summary.WasCanceled = True
                                End Try
                            End Using

                            ' Marks the batch canceled even when every item finished before the
                            ' token fired, so callers can see that cancellation was requested.
                            If cancellationToken.IsCancellationRequested Then
                                summary.WasCanceled = True
                            End If

                            SyncLock summaryLock
                                summary.OutputDirectories = outputDirSet.ToList()
                                ' A custom folder is always reported as the primary directory. In
                                ' subfolder mode, the first collected directory is used instead,
                                ' and HashSet order decides which one that is.
                                If Not optionsCopy.UseSourceOptimizedSubfolder AndAlso
                                   Not String.IsNullOrWhiteSpace(optionsCopy.CustomOutputDirectory) Then
                                    summary.PrimaryOutputDirectory = optionsCopy.CustomOutputDirectory
                                ElseIf summary.OutputDirectories.Count > 0 Then
                                    summary.PrimaryOutputDirectory = summary.OutputDirectories(0)
                                End If
                            End SyncLock

                            stopwatch.Stop()
                            summary.Elapsed = stopwatch.Elapsed
                            Return summary
                        End Function, cancellationToken)
    End Function

    ''' <summary>
    ''' Runs one item to a terminal state: Completed, Failed, or rethrowing cancellation for the
    ''' caller to mark Canceled. It updates the summary counters under summaryLock.
    ''' </summary>
    Private Sub ProcessSingleImage(item As ImageItem,
                                   options As OptimizeOptions,
                                   reservedPaths As HashSet(Of String),
                                   outputDirSet As HashSet(Of String),
                                   summary As BatchOptimizeSummary,
                                   summaryLock As Object,
                                   cancellationToken As Threading.CancellationToken)
        cancellationToken.ThrowIfCancellationRequested()
        ' Clears any earlier result so a re-run item does not keep stale output fields if it fails
        ' this time.
        item.ResetOptimizeResult()
        item.Status = ItemProcessStatus.Processing

        ' A missing or blank source path is counted as a failure without throwing, and no output
        ' path is reserved for it.
        If String.IsNullOrWhiteSpace(item.SourcePath) OrElse Not File.Exists(item.SourcePath) Then
            item.Status = ItemProcessStatus.Failed
            item.ErrorMessage = "元ファイルが見つかりません。"
            SyncLock summaryLock
                summary.FailedCount += 1
            End SyncLock
            Return
        End If

        ' Starts empty so that a failure before the path is reserved makes TryDeleteIncompleteFile
        ' do nothing.
        Dim outputFilePath As String = String.Empty
        Try
            Dim outputFormatSpec = ResolveOutputFormatSpec(options.OutputFormat, item.SourceExtension)
            Dim resolvedOutputDirectory As String = ResolveOutputDirectory(item, options)
            Directory.CreateDirectory(resolvedOutputDirectory)
            ' The path is reserved before decoding. If a later step fails, the reserved name stays
            ' taken for the rest of the batch.
            outputFilePath = ReserveSafeOutputPath(item.SourcePath, resolvedOutputDirectory, outputFormatSpec.Extension, reservedPaths)

            Dim originalSizeBytes As Long = item.OriginalSizeBytes
            ' A size of zero or less means the item did not know its size, so the size is read
            ' from disk and stored back on the item.
            If originalSizeBytes <= 0 Then
                originalSizeBytes = New FileInfo(item.SourcePath).Length
                item.OriginalSizeBytes = originalSizeBytes
            End If

            Dim quality = CUInt(options.GetClampedQuality())
            Dim maxWidth = options.GetEffectiveMaxWidth()
            Dim outputWidth = 0
            Dim outputHeight = 0

            Using image As New MagickImage(item.SourcePath)
                cancellationToken.ThrowIfCancellationRequested()
                ' Orientation is applied to the pixels first, because Strip then removes the EXIF
                ' orientation tag that would otherwise rotate the image.
                image.AutoOrient()

                ' ColorProfile を先に取得（Strip() がプロファイルも削除するため）
                Dim savedColorProfile As IColorProfile = Nothing
                If options.StripMetadata AndAlso options.PreserveColorProfile Then
                    savedColorProfile = image.GetColorProfile()
                End If

                If options.StripMetadata Then
                    image.Strip()
                    ' Strip()後に PNG 除外チャンクに tIME を追加
                    ExcludePngTimeChunk(image)
                    ' Removes these three profiles by name in addition to calling Strip, so they
                    ' are gone before the color profile is restored.
                    image.RemoveProfile("exif")
                    image.RemoveProfile("iptc")
                    image.RemoveProfile("xmp")
                    ' Strip()がプロファイルを削除するため、オプション有効時は復元する
                    If options.PreserveColorProfile AndAlso savedColorProfile IsNot Nothing Then
                        image.SetProfile(savedColorProfile)
                        ' PNG 出力時は ICC プロファイルチャンクを残すよう除外チャンクを設定し直す
                        If outputFormatSpec.MagickFormat = MagickFormat.Png Then
                            AllowIccChunkForPng(image)
                        End If
                    End If
                End If

                ' Example: with maxWidth 1200 and a source 800 wide, DoNotEnlarge skips the
                ' resize. Without DoNotEnlarge, the image is enlarged to 1200. Height 0 keeps the
                ' aspect ratio, and Greater limits the resize to shrinking.
                If maxWidth > 0 Then
                    Dim sourceWidth = CInt(image.Width)
                    If Not options.DoNotEnlarge OrElse sourceWidth > maxWidth Then
                        Dim resizeGeometry As New MagickGeometry(CUInt(maxWidth), 0UI) With {.Greater = options.DoNotEnlarge}
                        image.Resize(resizeGeometry)
                    End If
                End If

                cancellationToken.ThrowIfCancellationRequested()
                ConfigureFormatAndWrite(image, outputFormatSpec.MagickFormat, quality, outputFilePath)

                ' Dimensions are read after the write, so they reflect the resize and any
                ' format-specific changes.
                outputWidth = CInt(image.Width)
                outputHeight = CInt(image.Height)
            End Using

            ' The stored optimized size is the size of the file on disk, not an estimate from the
            ' encoder.
            Dim outputSizeBytes = New FileInfo(outputFilePath).Length

            item.OutputPath = outputFilePath
            item.OutputFormatLabel = outputFormatSpec.DisplayLabel
            item.OptimizedWidth = outputWidth
            item.OptimizedHeight = outputHeight
            item.OptimizedSizeBytes = outputSizeBytes
            ' These flags are set only when the item was already known to have such data and
            ' stripping was on.
            item.GpsWasStripped = options.StripMetadata AndAlso item.HasGps
            item.MetadataWasStripped = options.StripMetadata AndAlso item.HasAnyMetadata
            item.StatusNote = outputFormatSpec.FallbackNote
            item.Status = ItemProcessStatus.Completed

            SyncLock summaryLock
                summary.SuccessCount += 1
                summary.TotalOriginalBytes += originalSizeBytes
                summary.TotalOptimizedBytes += outputSizeBytes
                If item.GpsWasStripped Then summary.GpsRemovedCount += 1
                If item.MetadataWasStripped Then summary.MetadataRemovedCount += 1
                outputDirSet.Add(resolvedOutputDirectory)
            End SyncLock

        Catch ex As OperationCanceledException
            ' Removes the half-written file and rethrows, so the batch loop records the item as
            ' canceled instead of failed.
            TryDeleteIncompleteFile(outputFilePath)
            Throw
        Catch ex As Exception
            TryDeleteIncompleteFile(outputFilePath)
            item.Status = ItemProcessStatus.Failed
            ' Any other error deletes the partial output and marks only this item as failed; the
            ' batch keeps running.
            item.ErrorMessage = ExifInspectService.DescribeImageError(ex, item.SourcePath, True)
            SyncLock summaryLock
                summary.FailedCount += 1
            End SyncLock
        End Try
    End Sub

    ''' <summary>
    ''' Sets encoder options for each target format and writes the file. PNG and BMP ignore the
    ''' quality value. The final branch writes any other format with quality and no format-specific
    ''' defines.
    ''' </summary>
    Private Shared Sub ConfigureFormatAndWrite(image As MagickImage,
                                               format As MagickFormat,
                                               quality As UInteger,
                                               outputPath As String)
        Select Case format
            Case MagickFormat.Avif
                image.Format = MagickFormat.Avif
                image.Quality = quality
                ' The encoder speed define trades encoding time against compression.
                image.Settings.SetDefine(MagickFormat.Avif, "speed", "6")
                image.Write(outputPath, MagickFormat.Avif)
            Case MagickFormat.Jpg
                ' JPEG cannot store transparency, so transparent pixels are flattened onto white
                ' instead of being left to the encoder.
                If image.HasAlpha Then
                    image.BackgroundColor = MagickColors.White
                    image.Alpha(AlphaAction.Remove)
                End If
                image.Format = MagickFormat.Jpg
                image.Quality = quality
                ' Plane interlacing writes a progressive JPEG.
                image.Settings.Interlace = Interlace.Plane
                image.Write(outputPath, MagickFormat.Jpg)
            Case MagickFormat.Png
                image.Format = MagickFormat.Png
                ' Level 9 is the highest zlib compression level, which favors size over encoding
                ' speed.
                image.Settings.SetDefine(MagickFormat.Png, "compression-level", "9")
                image.Write(outputPath, MagickFormat.Png)
            Case MagickFormat.WebP
                image.Format = MagickFormat.WebP
                image.Quality = quality
                ' The WebP method define sets the effort spent on compression.
                image.Settings.SetDefine(MagickFormat.WebP, "method", "4")
                image.Write(outputPath, MagickFormat.WebP)
            Case MagickFormat.Bmp
                image.Format = MagickFormat.Bmp
                image.Write(outputPath, MagickFormat.Bmp)
            Case Else
                image.Quality = quality
                image.Write(outputPath, format)
        End Select
    End Sub

    ''' <summary>
    ''' 画像の属性を全て削除し、PNG 出力時の除外チャンクを設定し直す（iCCP は除外しない）。
    ''' </summary>
    Private Shared Sub AllowIccChunkForPng(image As MagickImage)
        ' ToList takes a copy of the names so that attributes can be removed while iterating.
        For Each key In image.AttributeNames.ToList()
            image.RemoveAttribute(key)
        Next
        ' This replaces the whole exclusion list, including the tIME entry added by
        ' ExcludePngTimeChunk. tIME is therefore listed again here, while iCCP is left out so the
        ' restored color profile is written.
        image.SetArtifact("png:exclude-chunk",
            "bKGD,caNv,cHRM,eXIf,gAMA,iTXt,pHYs,sRGB,tEXt,tIME,zCCP,date")
    End Sub

    ''' <summary>
    ''' Appends tIME to any existing exclusion list, keeping earlier entries. For example, an empty
    ''' list becomes "tIME", and "eXIf" becomes "eXIf,tIME".
    ''' </summary>
    Private Shared Sub ExcludePngTimeChunk(image As MagickImage)
        Dim existing = image.GetArtifact("png:exclude-chunk")
        image.SetArtifact("png:exclude-chunk",
            If(String.IsNullOrEmpty(existing), "tIME", existing & ",tIME"))
    End Sub

    ''' <summary>
    ''' An explicit setting is capped to the range 1 to 8; for example, 12 becomes 8. Otherwise the
    ''' value comes from the processor count: for AVIF it is half the count, capped at 4 (16
    ''' processors give 4, 2 processors give 1). For other formats it is the count capped at 6 (16
    ''' processors give 6).
    ''' </summary>
    Private Shared Function ResolveDegreeOfParallelism(options As OptimizeOptions) As Integer
        If options.MaxDegreeOfParallelism > 0 Then
            Return Math.Max(1, Math.Min(options.MaxDegreeOfParallelism, 8))
        End If

        Dim logicalProcessors = Math.Max(1, Environment.ProcessorCount)
        If options.OutputFormat = OutputImageFormat.Avif Then
            Return Math.Max(1, Math.Min(Math.Max(1, logicalProcessors \ 2), 4))
        Else
            Return Math.Max(1, Math.Min(logicalProcessors, 6))
        End If
    End Function

    Private Shared Function ResolveOutputDirectory(item As ImageItem, options As OptimizeOptions) As String
        If options.UseSourceOptimizedSubfolder Then
            ' In subfolder mode, output goes to an "optimized" folder beside each source. Each
            ' source folder gets its own folder, and an item with no source directory uses the
            ' application base directory.
            Return Path.Combine(If(String.IsNullOrEmpty(item.SourceDirectory), AppDomain.CurrentDomain.BaseDirectory, item.SourceDirectory), "optimized")
        End If
        Return options.CustomOutputDirectory
    End Function

    ''' <summary>
    ''' Returns a full path that is not the source file, does not exist on disk, and is not yet
    ''' claimed in this batch. Example: converting photo.jpg to WebP when photo.webp exists gives
    ''' photo_1.webp, and photo_2.webp if that is also taken. The loop keeps counting until it finds
    ''' a free name.
    ''' </summary>
    Private Function ReserveSafeOutputPath(sourcePath As String,
                                           outputDirectory As String,
                                           targetExtension As String,
                                           reservedPaths As HashSet(Of String)) As String
        Dim sourceFullPath = Path.GetFullPath(sourcePath)
        Dim sourceNameWithoutExt = Path.GetFileNameWithoutExtension(sourcePath)
        ' A name that is blank after removing the extension, such as ".png", falls back to
        ' "image".
        If String.IsNullOrWhiteSpace(sourceNameWithoutExt) Then
            sourceNameWithoutExt = "image"
        End If

        SyncLock _pathReserveLock
            Dim firstCandidate = Path.GetFullPath(Path.Combine(outputDirectory, sourceNameWithoutExt & targetExtension))
            ' Comparing with the source path stops a same-format, same-folder conversion from
            ' overwriting its own input.
            If Not String.Equals(firstCandidate, sourceFullPath, StringComparison.OrdinalIgnoreCase) AndAlso
               Not File.Exists(firstCandidate) AndAlso
               Not reservedPaths.Contains(firstCandidate) Then
                reservedPaths.Add(firstCandidate)
                Return firstCandidate
            End If

            Dim i = 1
            Do
                Dim candidate = Path.GetFullPath(Path.Combine(outputDirectory, String.Format(CultureInfo.InvariantCulture, "{0}_{1}{2}", sourceNameWithoutExt, i, targetExtension)))
                If Not String.Equals(candidate, sourceFullPath, StringComparison.OrdinalIgnoreCase) AndAlso
                   Not File.Exists(candidate) AndAlso
                   Not reservedPaths.Contains(candidate) Then
                    reservedPaths.Add(candidate)
                    Return candidate
                End If
                i += 1
            Loop
        End SyncLock
    End Function

    ''' <summary>
    ''' Explicitly requested formats map directly to a format spec. Any other value picks the format
    ''' from the source extension: JPEG, PNG, WebP and BMP keep their own format, HEIC/HEIF become
    ''' JPEG with a note, and anything else becomes WebP.
    ''' </summary>
    Private Shared Function ResolveOutputFormatSpec(requestedFormat As OutputImageFormat, sourceExtension As String) As OutputFormatSpec
        Select Case requestedFormat
            Case OutputImageFormat.WebP
                Return New OutputFormatSpec() With {.MagickFormat = MagickFormat.WebP, .Extension = ".webp", .DisplayLabel = "WebP", .FallbackNote = String.Empty}
            Case OutputImageFormat.Avif
                Return New OutputFormatSpec() With {.MagickFormat = MagickFormat.Avif, .Extension = ".avif", .DisplayLabel = "AVIF", .FallbackNote = String.Empty}
            Case OutputImageFormat.Jpeg
                Return New OutputFormatSpec() With {.MagickFormat = MagickFormat.Jpg, .Extension = ".jpg", .DisplayLabel = "JPEG", .FallbackNote = String.Empty}
            Case OutputImageFormat.Png
                Return New OutputFormatSpec() With {.MagickFormat = MagickFormat.Png, .Extension = ".png", .DisplayLabel = "PNG", .FallbackNote = String.Empty}
            Case Else
                ' A null extension becomes an empty string and falls through to the WebP default.
                Dim normalizedExt = If(sourceExtension, String.Empty).ToLowerInvariant()
                Select Case normalizedExt
                    Case ".jpg", ".jpeg"
                        Return New OutputFormatSpec() With {.MagickFormat = MagickFormat.Jpg, .Extension = ".jpg", .DisplayLabel = "JPEG", .FallbackNote = String.Empty}
                    Case ".png"
                        Return New OutputFormatSpec() With {.MagickFormat = MagickFormat.Png, .Extension = ".png", .DisplayLabel = "PNG", .FallbackNote = String.Empty}
                    Case ".webp"
                        Return New OutputFormatSpec() With {.MagickFormat = MagickFormat.WebP, .Extension = ".webp", .DisplayLabel = "WebP", .FallbackNote = String.Empty}
                    Case ".bmp"
                        Return New OutputFormatSpec() With {.MagickFormat = MagickFormat.Bmp, .Extension = ".bmp", .DisplayLabel = "BMP", .FallbackNote = String.Empty}
                    Case ".heic", ".heif"
                        Return New OutputFormatSpec() With {.MagickFormat = MagickFormat.Jpg, .Extension = ".jpg", .DisplayLabel = "JPEG", .FallbackNote = "HEIC→JPEG自動変換"}
                    Case Else
                        Return New OutputFormatSpec() With {.MagickFormat = MagickFormat.WebP, .Extension = ".webp", .DisplayLabel = "WebP", .FallbackNote = String.Empty}
                End Select
        End Select
    End Function

    ''' <summary>
    ''' Deletes the file on a best-effort basis, so a failed delete never replaces the original
    ''' error or cancellation.
    ''' </summary>
    Private Shared Sub TryDeleteIncompleteFile(filePath As String)
        If String.IsNullOrWhiteSpace(filePath) Then Return
        Try
            If File.Exists(filePath) Then File.Delete(filePath)
        Catch
            ' 削除失敗は無視
        End Try
    End Sub

    ''' <summary>
    ''' Holds the encoder format, the file extension including its dot, the label shown to the user,
    ''' and an optional note about a format change, which is empty when there is nothing to note.
    ''' </summary>
    Private Structure OutputFormatSpec
        Public MagickFormat As MagickFormat
        Public Extension As String
        Public DisplayLabel As String
        Public FallbackNote As String
    End Structure
End Class
End Namespace
