Imports System.IO
Imports System.Threading
Imports ImageMagick
Imports WebImagePrivacyOptimizer.Models
Imports WebImagePrivacyOptimizer.Services

''' <summary>
''' Drives MediaOptimizeService end to end on real files made by TestImages, then checks the updated
''' items, the batch summary and the written output as Magick reads it back.
''' </summary>
Public Class MediaOptimizeServiceTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance owns its own set of files, and Dispose releases them when the test ends.
    ''' </summary>
    Private ReadOnly _images As New TestImages()

    Public Sub Dispose() Implements IDisposable.Dispose
        _images.Dispose()
    End Sub

    ''' <summary>
    ''' Blocks on the async batch so the tests can stay synchronous. The same ImageItem objects
    ''' passed in are the ones the tests read afterward for status, sizes and output path.
    ''' </summary>
    Private Shared Function Optimize(options As OptimizeOptions, items As IReadOnlyList(Of ImageItem), Optional progress As IProgress(Of OptimizeProgressInfo) = Nothing, Optional token As CancellationToken = Nothing) As BatchOptimizeSummary
        Return New MediaOptimizeService().OptimizeBatchAsync(items, options, progress, token).GetAwaiter().GetResult()
    End Function

    ''' <summary>
    ''' Scans the file first, as the program does before a batch, then optimizes it alone.
    ''' </summary>
    Private Shared Function OptimizeOne(options As OptimizeOptions, path As String) As ImageItem
        Dim item = ExifInspectService.InspectImage(path)
        Optimize(options, {item})
        Return item
    End Function

    ''' <summary>
    ''' Reports on the worker's own thread, so the test can cancel at an exact point.
    ''' </summary>
    Private NotInheritable Class InlineProgress
        Implements IProgress(Of OptimizeProgressInfo)

        ''' <summary>
        ''' Must be set before the batch starts, because Report invokes it directly and a null value
        ''' would throw.
        ''' </summary>
        Public Property OnReport As Action(Of OptimizeProgressInfo)

        Public Sub Report(value As OptimizeProgressInfo) Implements IProgress(Of OptimizeProgressInfo).Report
            OnReport.Invoke(value)
        End Sub
    End Class

    ''' <summary>
    ''' JPEG, PNG and BMP keep both their name and their encoding, and their note stays empty. HEIC
    ''' is written as JPEG, and the item records the conversion note. In every case the output lands
    ''' in an "optimized" folder beside the source, and that folder is reported as the primary
    ''' output directory.
    ''' </summary>
    <Theory>
    <InlineData("photo.jpg", "photo.jpg", MagickFormat.Jpeg, "")>
    <InlineData("photo.png", "photo.png", MagickFormat.Png, "")>
    <InlineData("photo.bmp", "photo.bmp", MagickFormat.Bmp, "")>
    <InlineData("photo.heic", "photo.jpg", MagickFormat.Jpeg, "HEIC→JPEG自動変換")>
    Public Sub KeepOriginalPicksFormatBySourceExtension(source As String, output As String, format As MagickFormat, note As String)
        ' The .heic file holds JPEG bytes, which Magick reads by content.
        Dim item = ExifInspectService.InspectImage(_images.Make(source))

        Dim summary = Optimize(New OptimizeOptions With {.OutputFormat = OutputImageFormat.KeepOriginal}, {item})

        Dim optimizedDir = IO.Path.Combine(_images.Folder, "optimized")
        Assert.Equal(IO.Path.Combine(optimizedDir, output), item.OutputPath)
        Assert.Equal(note, item.StatusNote)
        Assert.Equal(optimizedDir, summary.PrimaryOutputDirectory)
        ' Ping reads only the header, which is enough to check the real encoding rather than
        ' trusting the output extension.
        Using written As New MagickImage()
            written.Ping(item.OutputPath)
            Assert.Equal(format, written.Format)
        End Using
    End Sub

    <Fact>
    Public Sub OutputNeverOverwritesSourceOrAnotherOutput()
        ' Two sources named photo go to a custom folder that is also the first source's folder.
        Dim webp = _images.Make("a/photo.webp")
        ' The second source has the same base name but sits in another folder, so both outputs
        ' compete for the same name in the shared target folder.
        Dim jpg = _images.Make("b/photo.jpg")
        Dim sourceBytes = File.ReadAllBytes(webp)
        Dim folder = IO.Path.GetDirectoryName(webp)
        Dim options As New OptimizeOptions With {.UseSourceOptimizedSubfolder = False, .CustomOutputDirectory = folder}

        Dim summary = Optimize(options, {ExifInspectService.InspectImage(webp), ExifInspectService.InspectImage(jpg)})

        Assert.Equal(2, summary.SuccessCount)
        Assert.Equal(folder, summary.PrimaryOutputDirectory)
        ' The source keeps photo.webp. With default options both outputs are WebP, so they take
        ' the next free numbered names, photo_1 and photo_2.
        Assert.Equal({"photo.webp", "photo_1.webp", "photo_2.webp"}, Directory.GetFiles(folder).Select(Function(p) IO.Path.GetFileName(p)).OrderBy(Function(n) n))
        ' The source in the output folder must be byte-for-byte unchanged.
        Assert.Equal(sourceBytes, File.ReadAllBytes(webp))
    End Sub

    ''' <summary>
    ''' Traced cases: 1600×1200 at the 800 preset scales by 0.5 to 800×600. With a custom limit of
    ''' 1000, a 400-wide image stays 400×300 when DoNotEnlarge is set; otherwise it scales by 2.5 to
    ''' 1000×750. A custom limit of 50 is raised to the 100-pixel floor, so 400×300 shrinks by 0.25
    ''' to 100×75. Original leaves the size alone.
    ''' </summary>
    <Theory>
    <InlineData(1600, 1200, ResizeWidthPreset.Width800, 0, True, 800, 600)>
    <InlineData(400, 300, ResizeWidthPreset.Custom, 1000, True, 400, 300)>
    <InlineData(400, 300, ResizeWidthPreset.Custom, 1000, False, 1000, 750)>
    <InlineData(400, 300, ResizeWidthPreset.Custom, 50, True, 100, 75)>
    <InlineData(400, 300, ResizeWidthPreset.Original, 0, True, 400, 300)>
    Public Sub ResizeFollowsWidthLimitAndDoNotEnlarge(width As Integer, height As Integer, preset As ResizeWidthPreset, custom As Integer, doNotEnlarge As Boolean, expectedWidth As Integer, expectedHeight As Integer)
        Dim path = _images.Make("photo.jpg", width, height)
        Dim options As New OptimizeOptions With {.ResizePreset = preset, .CustomMaxWidth = custom, .DoNotEnlarge = doNotEnlarge}

        Dim item = OptimizeOne(options, path)

        Assert.Equal(expectedWidth, item.OptimizedWidth)
        Assert.Equal(expectedHeight, item.OptimizedHeight)
        Using written As New MagickImage()
            written.Ping(item.OutputPath)
            ' Magick reports dimensions as UInteger, hence the conversion.
            Assert.Equal(CUInt(expectedWidth), written.Width)
            Assert.Equal(CUInt(expectedHeight), written.Height)
        End Using
    End Sub

    ''' <summary>
    ''' The pixels are stored as 1600×1200, but orientation 6 shows them as 1200 wide by 1600 tall.
    ''' The limit is applied after turning: 1200 down to 800 is a factor of 2/3, and 1600 × 2/3 =
    ''' 1066.67 rounds to 1067.
    ''' </summary>
    <Fact>
    Public Sub QuarterTurnIsStoodUprightBeforeTheWidthLimit()
        Dim path = _images.Make("turned.jpg", 1600, 1200, Sub(i)
                                                              Dim exif As New ExifProfile()
                                                              exif.SetValue(ExifTag.Orientation, 6US)
                                                              i.SetProfile(exif)
                                                              i.Orientation = Orientation.RightTop
                                                          End Sub)

        Dim item = OptimizeOne(New OptimizeOptions With {.ResizePreset = ResizeWidthPreset.Width800}, path)

        Assert.Equal(800, item.OptimizedWidth)
        Assert.Equal(1067, item.OptimizedHeight)
    End Sub

    <Theory>
    <InlineData(".jpg", OutputImageFormat.WebP, True, True)>
    <InlineData(".jpg", OutputImageFormat.WebP, True, False)>
    <InlineData(".png", OutputImageFormat.KeepOriginal, True, True)>
    <InlineData(".png", OutputImageFormat.KeepOriginal, True, False)>
    <InlineData(".jpg", OutputImageFormat.Jpeg, False, False)>
    Public Sub MetadataIsStrippedAndColorProfileKeptOnRequest(ext As String, format As OutputImageFormat, strip As Boolean, preserveIcc As Boolean)
        ' The source carries GPS, an Adobe RGB profile and a comment, so location data, other
        ' metadata and the color profile can each be checked separately in the output.
        Dim path = _images.Make("photo" & ext, setup:=Sub(i)
                                                          TestImages.AddGps(i)
                                                          i.SetProfile(ColorProfiles.AdobeRGB1998)
                                                          i.Comment = "trip"
                                                      End Sub)
        Dim options As New OptimizeOptions With {.OutputFormat = format, .StripMetadata = strip, .PreserveColorProfile = preserveIcc}

        Dim item = OptimizeOne(options, path)
        ' The output is checked with the same scanner that inspects sources.
        Dim output = ExifInspectService.InspectImage(item.OutputPath)

        Assert.Equal(ItemProcessStatus.Completed, item.Status)
        Assert.Equal(strip, item.GpsWasStripped)
        Assert.Equal(Not strip, output.HasGps)
        Assert.Equal(Not strip, output.HasAnyMetadata)
        ' With stripping on, the ICC profile survives only when preserveIcc is set. With stripping
        ' off, everything is carried over, including the profile.
        Assert.Equal(preserveIcc OrElse Not strip, output.HasColorProfile)
    End Sub

    <Fact>
    Public Sub SummaryCountsSuccessesFailuresAndRemovals()
        ' Five items: three valid images (one with GPS, one with only a camera model, one plain
        ' PNG), a four-byte corrupt file, and a path that does not exist.
        Dim gps = _images.Make("gps.jpg", setup:=AddressOf TestImages.AddGps)
        Dim camera = _images.Make("camera.jpg", setup:=Sub(i)
                                                           Dim exif As New ExifProfile()
                                                           exif.SetValue(ExifTag.Model, "X1")
                                                           i.SetProfile(exif)
                                                       End Sub)
        Dim plain = _images.Make("plain.png")
        Dim corrupt = _images.MakeFile("corrupt.jpg", {1, 2, 3, 4})
        Dim items = {gps, camera, plain, corrupt}.Select(Function(p) ExifInspectService.InspectImage(p)).ToList()
        ' Built directly, since there is no file to inspect.
        items.Add(New ImageItem(IO.Path.Combine(_images.Folder, "missing.jpg")))

        Dim summary = Optimize(New OptimizeOptions(), items)

        ' Only gps.jpg counts as a GPS removal. Both gps.jpg and camera.jpg count as metadata
        ' removals, and the plain PNG adds nothing. Byte totals include only the three successes.
        Assert.Equal(5, summary.TotalCount)
        Assert.Equal(3, summary.SuccessCount)
        Assert.Equal(2, summary.FailedCount)
        Assert.Equal(1, summary.GpsRemovedCount)
        Assert.Equal(2, summary.MetadataRemovedCount)
        Assert.Equal({gps, camera, plain}.Sum(Function(p) New FileInfo(p).Length), summary.TotalOriginalBytes)
        Assert.Equal(items.Take(3).Sum(Function(i) New FileInfo(i.OutputPath).Length), summary.TotalOptimizedBytes)
        Assert.Equal("元ファイルが見つかりません。", items(4).ErrorMessage)
        Assert.Equal(ItemProcessStatus.Failed, items(3).Status)
        ' A failed item must leave no partial output under its would-be WebP name.
        Assert.False(File.Exists(IO.Path.Combine(_images.Folder, "optimized", "corrupt.webp")))
    End Sub

    <Fact>
    Public Sub CancelWhileRunningLeavesNoOutputForUnfinishedItems()
        Dim items = Enumerable.Range(1, 4).Select(Function(n) ExifInspectService.InspectImage(_images.Make($"p{n}.jpg"))).ToList()
        ' With one worker and progress reported on the worker's thread, the first report cancels
        ' the token at a known point.
        Dim options As New OptimizeOptions With {.MaxDegreeOfParallelism = 1}
        Using cts As New CancellationTokenSource()
            Dim progress As New InlineProgress With {.OnReport = Sub(info) cts.Cancel()}

            Dim summary = Optimize(options, items, progress, cts.Token)

            ' Which items finish before the cancel lands depends on timing; no unfinished item may
            ' leave a file behind.
            Dim written = Directory.GetFiles(IO.Path.Combine(_images.Folder, "optimized"))
            Assert.True(summary.WasCanceled)
            Assert.InRange(summary.SuccessCount, 1, 3)
            ' Each completion must correspond to exactly one written file.
            Assert.Equal(summary.SuccessCount, written.Length)
            ' Any item that did not complete must keep an empty output path.
            Assert.All(items.Where(Function(i) i.Status <> ItemProcessStatus.Completed), Sub(i) Assert.Equal(String.Empty, i.OutputPath))
        End Using
    End Sub
End Class
