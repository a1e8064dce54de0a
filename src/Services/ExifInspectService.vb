' Scans image files for privacy-relevant metadata and records the findings on ImageItem objects.
' Dropped paths are expanded into a de-duplicated list of supported image files. Each file is
' first read header-only with ImageMagick's Ping, and a full decode follows only when the format
' may hide metadata and the file is small enough. EXIF, IPTC, XMP and free-text attributes feed
' shared flags and a single GpsSummary, and these decide the final PrivacyRiskLevel. Batches run
' in parallel under a semaphore, and progress is reported as each item finishes.
Imports ImageMagick
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Threading
Imports WebImagePrivacyOptimizer.Models

Namespace Services
Public NotInheritable Class ExifInspectService
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Matching is case-insensitive, so ".JPG" and ".jpg" are both accepted; the entries include
    ''' the leading dot because Path.GetExtension returns it.
    ''' </summary>
    Public Shared ReadOnly SupportedExtensions As HashSet(Of String) = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        ".jpg", ".jpeg", ".png", ".webp", ".heic", ".heif", ".bmp"
    }
    ''' <summary>
    ''' Files up to 50 MiB (52,428,800 bytes) may be fully decoded when the header-only read is not
    ''' enough; larger files are marked NotFullyChecked instead.
    ''' </summary>
    Private Const FallbackFullLoadMaxBytes As Long = 50L * 1024L * 1024L

    Private Shared ReadOnly IptcLocationTags As IptcTag() = {
        IptcTag.City, IptcTag.SubLocation, IptcTag.ProvinceState
    }

    ''' <summary>
    ''' Lowercase substrings matched against lowercased attribute names, so a name such as "GeoTag"
    ''' matches through "geo".
    ''' </summary>
    Private Shared ReadOnly TextLocationKeyFragments As String() = {
        "location", "gps", "latitude", "longitude", "address", "city", "geo"
    }

    ''' <summary>
    ''' Counted only when the element or attribute sits in a Photoshop or IPTC XMP namespace; see
    ''' ClassifyXmpNode.
    ''' </summary>
    Private Shared ReadOnly XmpLocationLocalNames As HashSet(Of String) = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "City", "State", "ProvinceState", "Location", "Sublocation"
    }

    ''' <summary>
    ''' Decides by extension only; the file's content is not opened here.
    ''' </summary>
    Public Shared Function IsSupportedImageFile(filePath As String) As Boolean
        If String.IsNullOrWhiteSpace(filePath) Then
            Return False
        End If

        Dim extension = IO.Path.GetExtension(filePath)
        Return Not String.IsNullOrEmpty(extension) AndAlso SupportedExtensions.Contains(extension)
    End Function

    ''' <summary>
    ''' Existing paths seed the seen set, so files already in the caller's list are not returned
    ''' again. Seed entries are used as given and not normalised, while new entries are full paths,
    ''' so seeds should already be full paths to match.
    ''' </summary>
    Public Shared Function ExpandDroppedPaths(inputPaths As IEnumerable(Of String), Optional existingPaths As ISet(Of String) = Nothing) As List(Of String)
        Dim result As New List(Of String)

        If inputPaths Is Nothing Then
            Return result
        End If

        ' Case-insensitive, so two spellings of one path that differ only in case count as the
        ' same file.
        Dim seen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        If existingPaths IsNot Nothing Then
            For Each existing In existingPaths
                If Not String.IsNullOrWhiteSpace(existing) Then
                    seen.Add(existing)
                End If
            Next
        End If

        For Each input As String In inputPaths
            If String.IsNullOrWhiteSpace(input) Then
                Continue For
            End If

            Try
                If File.Exists(input) Then
                    ' Normalising to a full path lets a relative and an absolute form of the same
                    ' file collapse into one entry; seen.Add returns False for a repeat, which
                    ' also skips adding it to result.
                    Dim fullPath = IO.Path.GetFullPath(input)
                    If IsSupportedImageFile(fullPath) AndAlso seen.Add(fullPath) Then
                        result.Add(fullPath)
                    End If
                ElseIf Directory.Exists(input) Then
                    CollectImagesFromDirectory(IO.Path.GetFullPath(input), True, seen, result)
                End If
            Catch
                ' 無視
            End Try
        Next

        Return result
    End Function

    ''' <summary>
    ''' Depth-first. Each directory's own files come before its subdirectories, so the result order
    ''' follows the folder tree.
    ''' </summary>
    Private Shared Sub CollectImagesFromDirectory(directoryPath As String, isRoot As Boolean, seen As HashSet(Of String), result As List(Of String))
        Try
            For Each filePath In Directory.EnumerateFiles(directoryPath)
                If IsSupportedImageFile(filePath) AndAlso seen.Add(filePath) Then
                    result.Add(filePath)
                End If
            Next

            For Each childDirectory In Directory.EnumerateDirectories(directoryPath)
                ' Any subdirectory named "optimized", in any letter case and at any depth, is
                ' skipped along with everything beneath it. Trailing separators are trimmed first
                ' so GetFileName returns the folder name and not an empty string.
                If String.Equals(IO.Path.GetFileName(childDirectory.TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar)), "optimized", StringComparison.OrdinalIgnoreCase) Then
                    Continue For
                End If

                CollectImagesFromDirectory(childDirectory, False, seen, result)
            Next
        Catch
            ' 無視
        End Try
    End Sub

    ''' <summary>
    ''' The outer Task.Run keeps the scheduling loop off the caller's thread. Each item then gets
    ''' its own task, and a semaphore caps how many inspect at once. Items whose task never runs
    ''' because the token was already cancelled keep whatever status they had.
    ''' </summary>
    Public Shared Function InspectBatchAsync(items As IReadOnlyList(Of ImageItem), progress As IProgress(Of OptimizeProgressInfo), cancellationToken As CancellationToken) As Task
        Return Task.Run(
            Async Function()
                MagickNativeLoader.Configure()

                Dim total = items.Count
                Dim done = 0

                ' Caps parallel scans at six, e.g. 8 processors give 6 workers and 4 processors
                ' give 4; at least one worker always runs.
                Dim workerCount = Math.Max(1, Math.Min(Environment.ProcessorCount, 6))
                Using semaphore As New SemaphoreSlim(workerCount, workerCount)

                    Dim tasks As New List(Of Task)(total)

                    For Each item In items
                        tasks.Add(Task.Run(
                            Async Function()
                                Dim acquired = False
                                Try
                                    ' If the wait is cancelled, acquired stays False, so the
                                    ' Finally block does not release a slot this task never took.
                                    Await semaphore.WaitAsync(cancellationToken).ConfigureAwait(False)
                                    acquired = True
                                    ' Rechecked after the slot is granted, because cancellation
                                    ' may arrive while the task waits in the queue.
                                    cancellationToken.ThrowIfCancellationRequested()
                                    InspectIntoItem(item)
                                    ' Interlocked gives each finished item a distinct count from 1
                                    ' to total, even though the reports can reach the handler out
                                    ' of order.
                                    Dim currentDone = Interlocked.Increment(done)

                                    If progress IsNot Nothing Then
                                        progress.Report(New OptimizeProgressInfo() With {
                                            .CompletedCount = currentDone,
                                            .TotalCount = total,
                                            .CurrentFileName = item.FileName,
                                            .UpdatedItem = item,
                                            .Message = String.Format(CultureInfo.InvariantCulture, "プライバシー自動スキャン中... ({0}/{1})", currentDone, total)
                                        })
                                    End If
                                Catch ex As OperationCanceledException
                                    item.Status = ItemProcessStatus.Canceled
                                Finally
                                    If acquired Then
                                        semaphore.Release()
                                    End If
                                End Try
                            End Function, cancellationToken))
                    Next

                    Try
                        ' Tasks created with an already-cancelled token end as cancelled, and
                        ' WhenAll then throws; this is caught so that cancelling finishes the
                        ' batch quietly.
                        Await Task.WhenAll(tasks).ConfigureAwait(False)
                    Catch ex As OperationCanceledException
                        ' キャンセルは正常終了として扱う
                    End Try
                End Using
            End Function, cancellationToken)
    End Function

    ''' <summary>
    ''' Builds a new item for one path and inspects it synchronously on the calling thread.
    ''' </summary>
    Public Shared Function InspectImage(filePath As String) As ImageItem
        Dim item As New ImageItem(filePath)
        InspectIntoItem(item)
        Return item
    End Function

    Public Shared Sub InspectIntoItem(item As ImageItem)
        If item Is Nothing Then
            Return
        End If

        MagickNativeLoader.Configure()

        ' Every result field is reset first, so re-inspecting an item does not keep flags or
        ' coordinates from an earlier scan; the extractors below only ever set flags to True.
        item.Status = ItemProcessStatus.Scanning
        item.ErrorMessage = String.Empty
        item.HasGps = False
        item.GpsLatitude = Nothing
        item.GpsLongitude = Nothing
        item.GpsSummary = String.Empty
        item.CameraModel = String.Empty
        item.HasExif = False
        item.HasIptc = False
        item.HasXmp = False
        item.HasTextMetadata = False
        item.HasColorProfile = False
        item.OrientationDescription = String.Empty
        item.PrivacyRisk = PrivacyRiskLevel.Unknown

        If String.IsNullOrWhiteSpace(item.SourcePath) OrElse Not File.Exists(item.SourcePath) Then
            item.Status = ItemProcessStatus.Failed
            item.ErrorMessage = "ファイルが見つかりません。"
            Return
        End If

        Try
            ' A size that cannot be read becomes 0. Zero fails both the fallbackAllowed and
            ' fullLoadSkipped tests, so such a file gets no full decode and is not marked
            ' NotFullyChecked.
            item.OriginalSizeBytes = New FileInfo(item.SourcePath).Length
        Catch
            item.OriginalSizeBytes = 0
        End Try

        Try
            Dim fullLoadSkipped = False

            Using image As New MagickImage()
                ' Ping でピクセル本体を読まずに解析する（巨大・特殊形式・壊れた画像でも全失敗しない）
                image.Ping(item.SourcePath)
                ' Both this call and the fallback call write into the same item. The second pass
                ' can add flags the first missed, and it overwrites dimensions, format and, when
                ' EXIF is present, CameraModel.
                ExtractMetadataFromImage(image, item)

                ' PNG is decided either by the detected format or by the extension, so a PNG saved
                ' under another name is still treated as PNG.
                Dim needsMetadataFallback = (image.Format = MagickFormat.Png) OrElse
                                            (item.SourceExtension = ".png")
                ' PNG/WebP/HEIC は標準メタデータ配置ではない場所に入っていることがある
                Dim isUnusualMetadataCarrier = (item.SourceExtension = ".heic") OrElse
                                               (item.SourceExtension = ".heif") OrElse
                                               (item.SourceExtension = ".webp")
                ' 原本を全読込で確認する場面（PNG、または WebP/HEIC でメタデータ未検出の時）
                Dim needsFallback = needsMetadataFallback OrElse
                                    (Not item.HasAnyMetadata AndAlso isUnusualMetadataCarrier)

                Dim fallbackAllowed = needsFallback AndAlso
                                      item.OriginalSizeBytes > 0 AndAlso
                                      item.OriginalSizeBytes <= FallbackFullLoadMaxBytes
                ' Only oversized files that needed the fallback count as skipped; a PNG of 60 MiB
                ' is flagged here, while a 60 MiB JPEG is not.
                fullLoadSkipped = needsFallback AndAlso item.OriginalSizeBytes > FallbackFullLoadMaxBytes

                ' PNG/WebP/HEIC などで Ping から漏れた場合、安全サイズ以下なら全読込で確認する
                If fallbackAllowed Then
                    ' This constructor decodes the whole image, which can take far more memory
                    ' than Ping; that is why it sits behind the size limit.
                    Using fallbackImage As New MagickImage(item.SourcePath)
                        ExtractMetadataFromImage(fallbackImage, item)
                    End Using
                End If
            End Using

            ' The checks run in order of priority and the first match wins: location data, then
            ' camera model, then any metadata, then an incomplete check. Safe is given only when
            ' none of these apply.
            If item.HasGps Then
                item.PrivacyRisk = PrivacyRiskLevel.GpsDetected
            ElseIf Not String.IsNullOrWhiteSpace(item.CameraModel) Then
                item.PrivacyRisk = PrivacyRiskLevel.CameraModelDetected
            ElseIf item.HasAnyMetadata Then
                item.PrivacyRisk = PrivacyRiskLevel.MetadataOnly
            ElseIf fullLoadSkipped Then
                item.PrivacyRisk = PrivacyRiskLevel.NotFullyChecked
            Else
                item.PrivacyRisk = PrivacyRiskLevel.Safe
            End If

            item.Status = ItemProcessStatus.Ready
        Catch ex As Exception
            item.PrivacyRisk = PrivacyRiskLevel.Unknown
            item.Status = ItemProcessStatus.Failed
            item.ErrorMessage = $"読込エラー: {DescribeImageError(ex, item.SourcePath, isWriting:=False)}"
        End Try
    End Sub

    ''' <summary>
    ''' The steps run in a fixed order: IPTC, XMP, text attributes, then EXIF. Address summaries are
    ''' written by whichever source finds something first, while EXIF coordinates found later
    ''' overwrite GpsSummary.
    ''' </summary>
    Private Shared Sub ExtractMetadataFromImage(image As IMagickImage(Of Byte), item As ImageItem)
        item.DetectedFormat = image.Format.ToString().ToUpperInvariant()

        ' Width and Height are taken from the header as stored, before the orientation is applied.
        Dim headerWidth = CInt(image.Width)
        Dim headerHeight = CInt(image.Height)

        Dim orientation = ResolveEffectiveOrientation(image)
        ' Example: a 4000×3000 header with orientation RightTop is shown upright as 3000×4000, so
        ' the two values are swapped.
        If IsRotated90Or270(orientation) Then
            ' 表示上は幅⇔高さが入れ替わる
            item.OriginalWidth = headerHeight
            item.OriginalHeight = headerWidth
            item.OrientationDescription = "回転あり（自動正立対象）"
        Else
            item.OriginalWidth = headerWidth
            item.OriginalHeight = headerHeight
            ' Mirrored-only orientations such as TopRight keep their dimensions but are still
            ' described, because auto-orient will change them.
            If orientation <> Orientation.Undefined AndAlso orientation <> Orientation.TopLeft Then
                item.OrientationDescription = "反転/回転あり（自動正立対象）"
            End If
        End If

        Dim colorProfile = image.GetColorProfile()
        item.HasColorProfile = colorProfile IsNot Nothing

        Dim iptcProfile = image.GetIptcProfile()
        ' An IPTC profile with no values does not count as IPTC metadata.
        If iptcProfile IsNot Nothing AndAlso iptcProfile.Values.Any() Then
            item.HasIptc = True
            DetectLocationInIptc(iptcProfile, item)
        End If

        Dim xmpProfile = image.GetXmpProfile()
        If xmpProfile IsNot Nothing Then
            Dim xmpBytes = xmpProfile.ToByteArray()
            ' An XMP profile whose byte array is empty does not count as XMP.
            If xmpBytes IsNot Nothing AndAlso xmpBytes.Length > 0 Then
                item.HasXmp = True
                DetectLocationInXmp(xmpBytes, item)
            End If
        End If

        DetectTextMetadata(image, item)

        Dim exifProfile = image.GetExifProfile()
        If exifProfile IsNot Nothing Then
            Dim values = exifProfile.Values
            If values IsNot Nothing AndAlso values.Count > 0 Then
                item.HasExif = True
            End If

            ' A GPS hit also forces HasExif, even when the value count test above did not pass.
            If DetectGpsInExif(exifProfile, item) Then
                item.HasGps = True
                item.HasExif = True
            End If

            Dim makeText = GetExifStringValue(exifProfile, ExifTag.Make)
            Dim modelText = GetExifStringValue(exifProfile, ExifTag.Model)
            ' CameraModel is set whenever an EXIF profile exists, even to an empty string, so a
            ' later pass without Make or Model clears an earlier value.
            item.CameraModel = FormatCameraModel(makeText, modelText)
        End If
    End Sub

    ''' <summary>
    ''' Returns whether any GPS data exists at all. Coordinates are filled in only when both
    ''' latitude and longitude decode.
    ''' </summary>
    Private Shared Function DetectGpsInExif(exifProfile As IExifProfile, item As ImageItem) As Boolean
        Dim latitudeRaw As IExifValue(Of Rational()) = exifProfile.GetValue(ExifTag.GPSLatitude)
        Dim longitudeRaw As IExifValue(Of Rational()) = exifProfile.GetValue(ExifTag.GPSLongitude)
        Dim latRef As IExifValue(Of String) = exifProfile.GetValue(ExifTag.GPSLatitudeRef)
        Dim lonRef As IExifValue(Of String) = exifProfile.GetValue(ExifTag.GPSLongitudeRef)
        Dim altitudeRaw As IExifValue(Of Rational) = exifProfile.GetValue(ExifTag.GPSAltitude)

        ' Any one of these is enough; a latitude reference letter on its own counts as GPS
        ' present.
        Dim hasGps = (latitudeRaw IsNot Nothing AndAlso latitudeRaw.Value IsNot Nothing AndAlso latitudeRaw.Value.Length > 0) OrElse
                     (longitudeRaw IsNot Nothing AndAlso longitudeRaw.Value IsNot Nothing AndAlso longitudeRaw.Value.Length > 0) OrElse
                     (latRef IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(latRef.Value)) OrElse
                     (lonRef IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(lonRef.Value)) OrElse
                     (altitudeRaw IsNot Nothing)

        ' Catches other GPS tags, such as a timestamp or map datum. GPSVersionID is excluded
        ' because it holds only a format version and no position.
        If Not hasGps AndAlso exifProfile.Values IsNot Nothing Then
            For Each value In exifProfile.Values
                If value Is Nothing OrElse value.Tag Is Nothing Then
                    Continue For
                End If

                Dim tagName = value.Tag.ToString()
                If tagName.StartsWith("GPS", StringComparison.OrdinalIgnoreCase) AndAlso
                   Not String.Equals(tagName, "GPSVersionID", StringComparison.OrdinalIgnoreCase) Then
                    hasGps = True
                    Exit For
                End If
            Next
        End If

        If hasGps Then
            Dim latValue = ConvertDmsToDecimal(If(latitudeRaw IsNot Nothing, latitudeRaw.Value, Nothing), If(latRef IsNot Nothing, latRef.Value, Nothing))
            Dim lonValue = ConvertDmsToDecimal(If(longitudeRaw IsNot Nothing, longitudeRaw.Value, Nothing), If(lonRef IsNot Nothing, lonRef.Value, Nothing))

            ' Decoded EXIF coordinates overwrite GpsSummary unconditionally, replacing an address
            ' or XMP summary written earlier in the same pass.
            If latValue.HasValue AndAlso lonValue.HasValue Then
                item.GpsLatitude = latValue
                item.GpsLongitude = lonValue
                item.GpsSummary = $"緯度 {latValue.Value.ToString("0.0000", CultureInfo.InvariantCulture)}, 経度 {lonValue.Value.ToString("0.0000", CultureInfo.InvariantCulture)}"
            ElseIf Not item.HasGpsCoordinates Then
                item.GpsSummary = "GPSメタデータ検出"
            End If
        End If

        Return hasGps
    End Function

    ''' <summary>
    ''' Gathers City, SubLocation and ProvinceState values into one de-duplicated list. Matching is
    ''' case-sensitive, so "Tokyo" and "TOKYO" both appear.
    ''' </summary>
    Private Shared Sub DetectLocationInIptc(iptcProfile As IIptcProfile, item As ImageItem)
        Dim parts As New List(Of String)()

        For Each tag In IptcLocationTags
            Try
                For Each value In iptcProfile.GetAllValues(tag)
                    ' NUL padding is removed before trimming, so a value made only of NULs counts
                    ' as empty.
                    Dim text = If(value Is Nothing, String.Empty, If(value.Value, String.Empty).Replace(vbNullChar, String.Empty).Trim())
                    If text.Length > 0 AndAlso Not parts.Contains(text) Then
                        parts.Add(text)
                    End If
                Next
            Catch
            End Try
        Next

        If parts.Count > 0 Then
            MarkAddressLocation(item, "IPTC", parts)
        End If
    End Sub

    Private Shared Sub DetectTextMetadata(image As IMagickImage(Of Byte), item As ImageItem)
        Dim addressParts As New List(Of String)()

        For Each attributeName In image.AttributeNames
            ' Names containing a colon are skipped, so only attribute names without a prefix are
            ' considered here.
            If String.IsNullOrEmpty(attributeName) OrElse attributeName.IndexOf(":"c) >= 0 Then
                Continue For
            End If

            Dim attributeValue = image.GetAttribute(attributeName)
            If String.IsNullOrWhiteSpace(attributeValue) Then
                Continue For
            End If

            ' Any non-blank attribute, location-related or not, marks the image as having text
            ' metadata.
            item.HasTextMetadata = True

            Dim key = attributeName.ToLowerInvariant()
            If Not TextLocationKeyFragments.Any(Function(fragment) key.Contains(fragment)) Then
                Continue For
            End If

            ' Line breaks are flattened so the value fits in a one-line summary. Example: a
            ' 75-character value keeps its first 60 characters followed by "...".
            Dim text = attributeValue.Replace(vbCr, " ").Replace(vbLf, " ").Trim()
            If text.Length > 60 Then
                text = text.Substring(0, 60) & "..."
            End If

            If Not addressParts.Contains(text) Then
                addressParts.Add(text)
            End If
        Next

        If addressParts.Count > 0 Then
            MarkAddressLocation(item, "文字情報", addressParts)
        End If
    End Sub

    ''' <summary>
    ''' Parses the XMP packet as XML and checks every element and attribute. When parsing fails it
    ''' falls back to a plain substring search, which can detect GPS but yields no coordinates or
    ''' address parts.
    ''' </summary>
    Private Shared Sub DetectLocationInXmp(xmpBytes As Byte(), item As ImageItem)
        ' NULs, a byte-order mark and surrounding whitespace are stripped so that padding around
        ' the packet does not reach the parser.
        Dim xmpText = Encoding.UTF8.GetString(xmpBytes).Trim(ChrW(0), ChrW(&HFEFF), " "c, ControlChars.Cr, ControlChars.Lf, ControlChars.Tab)

        Dim hasGpsTag = False
        Dim latText As String = Nothing
        Dim lonText As String = Nothing
        Dim addressParts As New List(Of String)()

        Try
            Dim xmlDocument = XDocument.Parse(xmpText)

            For Each element In xmlDocument.Descendants()
                ' Element values include the text of all their descendants, but ClassifyXmpNode
                ' filters by name, so only matching elements are used.
                ClassifyXmpNode(element.Name, element.Value, hasGpsTag, latText, lonText, addressParts)

                For Each attribute In element.Attributes()
                    ClassifyXmpNode(attribute.Name, attribute.Value, hasGpsTag, latText, lonText, addressParts)
                Next
            Next
        Catch
            ' XML として解析できない場合は文字列ベースで簡易判定する
            hasGpsTag = xmpText.IndexOf("GPSLatitude", StringComparison.OrdinalIgnoreCase) >= 0 OrElse
                        xmpText.IndexOf("GPSLongitude", StringComparison.OrdinalIgnoreCase) >= 0
        End Try

        If hasGpsTag Then
            item.HasGps = True

            Dim latValue = ParseXmpGpsCoordinate(latText)
            Dim lonValue = ParseXmpGpsCoordinate(lonText)

            ' XMP coordinates never replace ones already set, because the EXIF values are
            ' preferred when both exist.
            If latValue.HasValue AndAlso lonValue.HasValue AndAlso Not item.HasGpsCoordinates Then
                item.GpsLatitude = latValue
                item.GpsLongitude = lonValue
                item.GpsSummary = $"緯度 {latValue.Value.ToString("0.0000", CultureInfo.InvariantCulture)}, 経度 {lonValue.Value.ToString("0.0000", CultureInfo.InvariantCulture)}（XMP）"
            ElseIf Not item.HasGpsCoordinates Then
                item.GpsSummary = "GPSメタデータ検出（XMP）"
            End If
        End If

        If addressParts.Count > 0 Then
            MarkAddressLocation(item, "XMP", addressParts)
        End If
    End Sub

    ''' <summary>
    ''' Sets hasGpsTag and captures the first non-empty latitude and longitude text. Only names in a
    ''' namespace containing "exif" count as GPS, so a GPS-named property under another schema is
    ''' ignored.
    ''' </summary>
    Private Shared Sub ClassifyXmpNode(name As XName, value As String, ByRef hasGpsTag As Boolean, ByRef latText As String, ByRef lonText As String, addressParts As List(Of String))
        Dim text = If(value, String.Empty).Trim()
        If text.Length = 0 Then
            Return
        End If

        Dim localName = name.LocalName
        Dim namespaceName = name.NamespaceName

        If localName.StartsWith("GPS", StringComparison.OrdinalIgnoreCase) AndAlso
           Not String.Equals(localName, "GPSVersionID", StringComparison.OrdinalIgnoreCase) AndAlso
           namespaceName.IndexOf("exif", StringComparison.OrdinalIgnoreCase) >= 0 Then
            hasGpsTag = True

            If String.Equals(localName, "GPSLatitude", StringComparison.OrdinalIgnoreCase) AndAlso latText Is Nothing Then
                latText = text
            ElseIf String.Equals(localName, "GPSLongitude", StringComparison.OrdinalIgnoreCase) AndAlso lonText Is Nothing Then
                lonText = text
            End If
        ElseIf XmpLocationLocalNames.Contains(localName) Then
            ' photoshop(住所, XMP-photoshop), Iptc4xmpCore(Location)
            If namespaceName.IndexOf("ns.adobe.com/photoshop", StringComparison.OrdinalIgnoreCase) >= 0 OrElse
               namespaceName.IndexOf("iptc.org", StringComparison.OrdinalIgnoreCase) >= 0 Then
                If Not addressParts.Contains(text) Then
                    addressParts.Add(text)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Parses the XMP "degrees,minutes[,seconds]" form ending in a direction letter. Example:
    ''' "35,40.5N" gives 35 + 40.5/60 = 35.675, and "139,45,30W" gives -(139 + 0.75 + 0.00833) ≈
    ''' -139.7583.
    ''' </summary>
    Private Shared Function ParseXmpGpsCoordinate(text As String) As Double?
        If String.IsNullOrWhiteSpace(text) Then
            Return Nothing
        End If

        Dim value = text.Trim()
        ' The input was already checked to be non-blank, so the trimmed string has at least one
        ' character to index.
        Dim directionChar = Char.ToUpperInvariant(value(value.Length - 1))
        If "NSEW".IndexOf(directionChar) < 0 Then
            Return Nothing
        End If

        Dim body = value.Substring(0, value.Length - 1)
        Dim parts = body.Split(","c)
        ' A bare number without a comma, or four or more parts, is rejected, so a plain decimal
        ' such as "35.675N" returns Nothing.
        If parts.Length < 2 OrElse parts.Length > 3 Then
            Return Nothing
        End If

        Dim numbers As New List(Of Double)()
        For Each part In parts
            Dim number As Double
            ' InvariantCulture keeps "." as the decimal separator whatever the machine's locale.
            If Not Double.TryParse(part.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, number) Then
                Return Nothing
            End If

            numbers.Add(number)
        Next

        Dim decimalValue As Double = numbers(0) + numbers(1) / 60.0R
        If numbers.Count = 3 Then
            decimalValue += numbers(2) / 3600.0R
        End If

        If directionChar = "S"c OrElse directionChar = "W"c Then
            decimalValue = -decimalValue
        End If

        Return decimalValue
    End Function

    ''' <summary>
    ''' Address and place-name text counts as location, so HasGps is set and the item is rated
    ''' GpsDetected. The summary is written only if nothing has claimed it yet, so the first source
    ''' to report wins.
    ''' </summary>
    Private Shared Sub MarkAddressLocation(item As ImageItem, source As String, parts As List(Of String))
        item.HasGps = True

        If String.IsNullOrEmpty(item.GpsSummary) Then
            ' Example: parts "Shibuya" and "Tokyo" from IPTC produce "住所・地名（IPTC）: Shibuya /
            ' Tokyo".
            item.GpsSummary = $"住所・地名（{source}）: {String.Join(" / ", parts)}"
        End If
    End Sub

    ''' <summary>
    ''' Needs all three of degrees, minutes and seconds. Example: 35/1, 30/1, 36/1 with ref "S"
    ''' gives -(35 + 0.5 + 0.01) = -35.51. Any zero denominator makes the whole result Nothing.
    ''' </summary>
    Private Shared Function ConvertDmsToDecimal(dms As Rational(), refText As String) As Double?
        If dms Is Nothing OrElse dms.Length < 3 Then
            Return Nothing
        End If

        Dim degrees = RationalToDouble(dms(0))
        Dim minutes = RationalToDouble(dms(1))
        Dim seconds = RationalToDouble(dms(2))

        If Double.IsNaN(degrees) OrElse Double.IsNaN(minutes) OrElse Double.IsNaN(seconds) Then
            Return Nothing
        End If

        Dim decimalValue = degrees + (minutes / 60.0R) + (seconds / 3600.0R)
        ' The ref letter is upper-cased, so "s" and "w" also negate; any other or missing ref
        ' leaves the value positive.
        Dim direction = If(refText, String.Empty).Trim().ToUpperInvariant()

        If direction = "S" OrElse direction = "W" Then
            decimalValue = -decimalValue
        End If

        Return decimalValue
    End Function

    Private Shared Function RationalToDouble(value As Rational) As Double
        If value.Denominator = 0UI Then
            Return Double.NaN
        End If

        ' Integer operands with "/" produce a Double in VB, so 1/2 gives 0.5 and not 0.
        Return value.Numerator / value.Denominator
    End Function

    Private Shared Function GetExifStringValue(exifProfile As IExifProfile, tag As ExifTag(Of String)) As String
        Try
            Dim value = exifProfile.GetValue(tag)
            If value Is Nothing OrElse value.Value Is Nothing Then
                Return String.Empty
            End If

            ' EXIF ASCII values are often NUL-terminated or NUL-padded, so NULs are removed before
            ' trimming.
            Return value.Value.Replace(vbNullChar, String.Empty).Trim()
        Catch
            Return String.Empty
        End Try
    End Function

    Private Shared Function FormatCameraModel(makeText As String, modelText As String) As String
        Dim make = If(makeText, String.Empty).Trim()
        Dim model = If(modelText, String.Empty).Trim()

        If String.IsNullOrEmpty(make) AndAlso String.IsNullOrEmpty(model) Then
            Return String.Empty
        End If

        If String.IsNullOrEmpty(make) Then
            Return model
        End If

        If String.IsNullOrEmpty(model) Then
            Return make
        End If

        ' Avoids repeating the maker. Example: make "Maker" with model "Maker X100" returns "Maker
        ' X100", while make "Maker" with model "X100" returns "Maker X100" by joining the two.
        If model.StartsWith(make, StringComparison.OrdinalIgnoreCase) Then
            Return model
        End If

        Return make & " " & model
    End Function

    ''' <summary>
    ''' The orientation reported by ImageMagick is used when it is non-trivial. Otherwise the raw
    ''' EXIF tag is mapped, which can still reveal a rotation when the reported value is TopLeft or
    ''' Undefined.
    ''' </summary>
    Private Shared Function ResolveEffectiveOrientation(image As IMagickImage(Of Byte)) As Orientation
        If image.Orientation <> Orientation.Undefined AndAlso image.Orientation <> Orientation.TopLeft Then
            Return image.Orientation
        End If

        Try
            Dim exifProfile = image.GetExifProfile()
            If exifProfile IsNot Nothing Then
                Dim exifOrientation = exifProfile.GetValue(ExifTag.Orientation)
                If exifOrientation IsNot Nothing Then
                    ' EXIF values 1 to 8 map to the eight orientations; any other value falls
                    ' through to image.Orientation below.
                    Select Case exifOrientation.Value
                        Case 1US : Return Orientation.TopLeft
                        Case 2US : Return Orientation.TopRight
                        Case 3US : Return Orientation.BottomRight
                        Case 4US : Return Orientation.BottomLeft
                        Case 5US : Return Orientation.LeftTop
                        Case 6US : Return Orientation.RightTop
                        Case 7US : Return Orientation.RightBottom
                        Case 8US : Return Orientation.LeftBottom
                    End Select
                End If
            End If
        Catch
        End Try

        Return image.Orientation
    End Function

    ''' <summary>
    ''' The four orientations listed here are the ones whose display transposes the image, so width
    ''' and height swap.
    ''' </summary>
    Private Shared Function IsRotated90Or270(orientation As Orientation) As Boolean
        Select Case orientation
            Case Orientation.LeftTop,
                 Orientation.RightTop,
                 Orientation.RightBottom,
                 Orientation.LeftBottom
                Return True
            Case Else
                Return False
        End Select
    End Function

    Private Shared Function ShortenErrorMessage(message As String) As String
        If String.IsNullOrWhiteSpace(message) Then
            Return "不明なエラー"
        End If

        ' Flattens a message to one line and caps it at 120 characters plus "..." so it fits in an
        ' item's error text.
        Dim singleLine = message.Replace(vbCrLf, " ").Replace(vbLf, " ").Trim()
        If singleLine.Length > 120 Then
            Return singleLine.Substring(0, 120) & "..."
        End If

        Return singleLine
    End Function

    ''' <summary>
    ''' 例外とファイル状態から、ユーザー向けの説明（日本語）を返します。
    ''' </summary>
    Friend Shared Function DescribeImageError(ex As Exception, sourcePath As String, isWriting As Boolean) As String
        ' GetBaseException unwraps nested inner exceptions, so the innermost cause decides the
        ' message.
        Dim baseEx = If(ex Is Nothing, Nothing, ex.GetBaseException())
        If baseEx Is Nothing Then
            Return "不明なエラー"
        End If

        If TypeOf baseEx Is ImageMagick.MagickException Then
            ' The empty-file check comes first, so a zero-byte file is reported as empty whatever
            ' Magick error it raised.
            If IsEmptyFile(sourcePath) Then
                Return "ファイルが空です（0バイト）。"
            End If

            If TypeOf baseEx Is ImageMagick.MagickCorruptImageErrorException Then
                Return "画像データが壊れているか、途中で切れています。"
            End If

            If TypeOf baseEx Is ImageMagick.MagickMissingDelegateErrorException Then
                Return "この形式の画像は読み込めません（拡張子と中身が違うか、対応していない形式です）。"
            End If

            If TypeOf baseEx Is ImageMagick.MagickBlobErrorException OrElse
               TypeOf baseEx Is ImageMagick.MagickFileOpenErrorException Then
                ' isWriting only changes the wording for open or blob errors, adding advice about
                ' saving and free space.
                If isWriting Then
                    Return "ファイルを開けないか、保存できませんでした（ほかのアプリで使用中か、アクセス権・保存先の空き容量を確認してください）。"
                End If

                Return "ファイルを開けませんでした（ほかのアプリで使用中か、アクセス権がない可能性があります）。"
            End If

            If TypeOf baseEx Is ImageMagick.MagickResourceLimitErrorException OrElse
               TypeOf baseEx Is ImageMagick.MagickCacheErrorException Then
                Return "画像が大きすぎるため処理できませんでした（メモリ不足の可能性があります）。"
            End If

            Return "画像を処理できませんでした（壊れているか、対応していない形式の可能性があります）。"
        End If

        If TypeOf baseEx Is OutOfMemoryException Then
            Return "メモリが不足したため処理できませんでした。"
        End If

        ' Non-Magick exceptions other than out-of-memory show their own shortened message.
        Return ShortenErrorMessage(baseEx.Message)
    End Function

    Private Shared Function IsEmptyFile(filePath As String) As Boolean
        Try
            ' Any I/O error while checking makes this return False, so the caller falls back to
            ' the generic Magick messages.
            Return Not String.IsNullOrEmpty(filePath) AndAlso File.Exists(filePath) AndAlso New FileInfo(filePath).Length = 0L
        Catch
            Return False
        End Try
    End Function
End Class
End Namespace
