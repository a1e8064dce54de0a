Imports System.IO
Imports System.Text
Imports ImageMagick
Imports WebImagePrivacyOptimizer.Models
Imports WebImagePrivacyOptimizer.Services

Public Class ExifInspectServiceTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test and calls Dispose after it. Each test therefore
    ''' gets its own TestImages and releases it when done.
    ''' </summary>
    Private ReadOnly _images As New TestImages()

    Public Sub Dispose() Implements IDisposable.Dispose
        _images.Dispose()
    End Sub

    ''' <summary>
    ''' Builds an XMP packet with a single rdf:Description. The exif and photoshop namespaces are
    ''' declared on that element so the caller's attribute text, such as exif:GPSLatitude or
    ''' photoshop:City, resolves, and the "/&gt;" after it closes the element. The packet is UTF-8
    ''' encoded into an XmpProfile.
    ''' </summary>
    Private Shared Function XmpPacket(description As String) As XmpProfile
        Dim xml = "<x:xmpmeta xmlns:x=""adobe:ns:meta/""><rdf:RDF xmlns:rdf=""http://www.w3.org/1999/02/22-rdf-syntax-ns#"">" &
                  "<rdf:Description rdf:about="""" xmlns:exif=""http://ns.adobe.com/exif/1.0/"" xmlns:photoshop=""http://ns.adobe.com/photoshop/1.0/"" " &
                  description & "/></rdf:RDF></x:xmpmeta>"
        Return New XmpProfile(Encoding.UTF8.GetBytes(xml))
    End Function

    ''' <summary>
    ''' Each row gives the reference letters and the expected signed result. 35.675 is 35 + 40/60 +
    ''' 30/3600 and 139.758333 is 139 + 45/60 + 30/3600; S and W make the value negative, and the
    ''' text keeps six decimals. The WebP row checks the same reading in that container.
    ''' </summary>
    <Theory>
    <InlineData("N", "E", ".jpg", 35.675, 139.758333, "35.675000, 139.758333")>
    <InlineData("S", "W", ".jpg", -35.675, -139.758333, "-35.675000, -139.758333")>
    <InlineData("S", "E", ".webp", -35.675, 139.758333, "-35.675000, 139.758333")>
    Public Sub ExifGpsDegreesMinutesSecondsBecomeSignedDecimal(latRef As String, lonRef As String, ext As String, lat As Double, lon As Double, text As String)
        Dim path = _images.Make("gps" & ext, setup:=Sub(i) i.SetProfile(TestImages.GpsExif(latRef, lonRef)))

        Dim item = ExifInspectService.InspectImage(path)

        Assert.True(item.HasGps)
        ' The last argument is the number of decimal places compared, so the repeating third of
        ' 139.7583333… does not matter at 5 places.
        Assert.Equal(lat, item.GpsLatitude.Value, 5)
        Assert.Equal(lon, item.GpsLongitude.Value, 5)
        Assert.Equal(text, item.GpsCoordinatesText)
        Assert.Equal(PrivacyRiskLevel.GpsDetected, item.PrivacyRisk)
        Assert.Equal(ItemProcessStatus.Ready, item.Status)
    End Sub

    <Fact>
    Public Sub XmpGpsInDegreesAndDecimalMinutesIsParsed()
        ' Degrees with decimal minutes and degrees-minutes-seconds are both given: 35 + 40.5/60 =
        ' 35.675, and the trailing W turns 139 + 45/60 + 30/3600 into -139.758333.
        Dim path = _images.Make("xmp.jpg", setup:=Sub(i) i.SetProfile(XmpPacket("exif:GPSLatitude=""35,40.5N"" exif:GPSLongitude=""139,45,30W""")))

        Dim item = ExifInspectService.InspectImage(path)

        Assert.True(item.HasXmp)
        Assert.Equal(35.675, item.GpsLatitude.Value, 5)
        Assert.Equal(-139.758333, item.GpsLongitude.Value, 5)
        Assert.Equal(PrivacyRiskLevel.GpsDetected, item.PrivacyRisk)
        Assert.Contains("（XMP）", item.GpsSummary)
    End Sub

    ''' <summary>
    ''' A city name with no coordinates still counts as location: HasGps is true and
    ''' HasGpsCoordinates false. The summary names the source, IPTC or XMP, in full-width
    ''' parentheses.
    ''' </summary>
    <Theory>
    <InlineData("iptc", "住所・地名（IPTC）: Shibuya")>
    <InlineData("xmp", "住所・地名（XMP）: Shibuya")>
    Public Sub AddressAloneCountsAsGps(source As String, summary As String)
        Dim path = _images.Make("address.jpg", setup:=Sub(i)
                                                          If source = "iptc" Then
                                                              Dim iptc As New IptcProfile()
                                                              iptc.SetValue(IptcTag.City, "Shibuya")
                                                              i.SetProfile(iptc)
                                                          Else
                                                              i.SetProfile(XmpPacket("photoshop:City=""Shibuya"""))
                                                          End If
                                                      End Sub)

        Dim item = ExifInspectService.InspectImage(path)

        Assert.True(item.HasGps)
        Assert.False(item.HasGpsCoordinates)
        Assert.Equal(PrivacyRiskLevel.GpsDetected, item.PrivacyRisk)
        Assert.Equal(summary, item.GpsSummary)
    End Sub

    ''' <summary>
    ''' When the model already begins with the make ("ABC 100"), it is used as is. Otherwise make
    ''' and model are joined with a space, and with no make the model stands alone.
    ''' </summary>
    <Theory>
    <InlineData("ABC", "ABC 100", "ABC 100")>
    <InlineData("Maker", "X1", "Maker X1")>
    <InlineData("", "X1", "X1")>
    Public Sub MakeAndModelAreMergedWithoutRepeatingTheMake(make As String, model As String, expected As String)
        Dim path = _images.Make("camera.jpg", setup:=Sub(i)
                                                         Dim exif As New ExifProfile()
                                                         ' An empty make writes no Make tag at all, rather
                                                         ' than an empty one.
                                                         If make <> "" Then exif.SetValue(ExifTag.Make, make)
                                                         exif.SetValue(ExifTag.Model, model)
                                                         i.SetProfile(exif)
                                                     End Sub)

        Dim item = ExifInspectService.InspectImage(path)

        Assert.Equal(expected, item.CameraModel)
        Assert.Equal(PrivacyRiskLevel.CameraModelDetected, item.PrivacyRisk)
    End Sub

    <Fact>
    Public Sub QuarterTurnOrientationSwapsWidthAndHeight()
        ' The writer keeps EXIF Orientation in step with the image's own orientation, so both are set.
        Dim path = _images.Make("turned.jpg", 400, 300, Sub(i)
                                                            Dim exif As New ExifProfile()
                                                            ' 6US is the unsigned-short EXIF Orientation value
                                                            ' 6, a quarter turn, so the 400×300 pixels are
                                                            ' expected back as 300 wide and 400 high.
                                                            exif.SetValue(ExifTag.Orientation, 6US)
                                                            i.SetProfile(exif)
                                                            i.Orientation = Orientation.RightTop
                                                        End Sub)

        Dim item = ExifInspectService.InspectImage(path)

        Assert.Equal(300, item.OriginalWidth)
        Assert.Equal(400, item.OriginalHeight)
        Assert.Equal("回転あり（自動正立対象）", item.OrientationDescription)
    End Sub

    <Fact>
    Public Sub PngTextChunkMissedByPingIsFoundByFullLoad()
        ' Ping does not return a PNG tEXt comment; only the full load sees it.
        Dim path = _images.Make("comment.png", setup:=Sub(i) i.Comment = "holiday")

        Dim item = ExifInspectService.InspectImage(path)

        Assert.True(item.HasTextMetadata)
        Assert.Equal(PrivacyRiskLevel.MetadataOnly, item.PrivacyRisk)
    End Sub

    <Theory>
    <InlineData(".jpg")>
    <InlineData(".png")>
    <InlineData(".webp")>
    Public Sub PlainImageIsSafe(ext As String)
        ' The image made with no setup carries no profile or comment. All three formats are
        ' expected to report no metadata and the 400 × 300 size.
        Dim item = ExifInspectService.InspectImage(_images.Make("plain" & ext))

        Assert.False(item.HasAnyMetadata)
        Assert.Equal(PrivacyRiskLevel.Safe, item.PrivacyRisk)
        Assert.Equal(ItemProcessStatus.Ready, item.Status)
        Assert.Equal("400 × 300", item.ResolutionText)
    End Sub

    <Theory>
    <InlineData("missing", "ファイルが見つかりません。")>
    <InlineData("empty", "ファイルが空です（0バイト）。")>
    <InlineData("corrupt", "画像データが壊れているか、途中で切れています。")>
    Public Sub UnreadableFileFailsWithReason(kind As String, reason As String)
        ' For "missing" nothing is written, so the path names a file that does not exist. The
        ' other kinds write a zero-byte file or bytes that are not an image.
        Dim path = IO.Path.Combine(_images.Folder, kind & ".jpg")
        If kind = "empty" Then _images.MakeFile(kind & ".jpg", New Byte() {})
        If kind = "corrupt" Then _images.MakeFile(kind & ".jpg", Encoding.ASCII.GetBytes("not an image"))

        Dim item = ExifInspectService.InspectImage(path)

        Assert.Equal(ItemProcessStatus.Failed, item.Status)
        Assert.Equal(PrivacyRiskLevel.Unknown, item.PrivacyRisk)
        ' EndsWith lets the message carry text ahead of the reason, and every failure shows the
        ' badge 解析不可.
        Assert.EndsWith(reason, item.ErrorMessage)
        Assert.Equal("解析不可", item.PrivacyBadgeText)
    End Sub

    <Fact>
    Public Sub RescanClearsEarlierFindings()
        ' The same item is scanned twice: after the first scan finds GPS, the file is remade
        ' without it. InspectIntoItem must then reset the earlier GPS fields and risk instead of
        ' only adding new findings.
        Dim path = _images.Make("gps.jpg", setup:=AddressOf TestImages.AddGps)
        Dim item = ExifInspectService.InspectImage(path)
        _images.Make("gps.jpg")

        ExifInspectService.InspectIntoItem(item)

        Assert.False(item.HasGps)
        Assert.Null(item.GpsLatitude)
        Assert.Equal(String.Empty, item.GpsSummary)
        Assert.Equal(PrivacyRiskLevel.Safe, item.PrivacyRisk)
    End Sub

    ''' <summary>
    ''' The rows cover an upper-case extension, HEIF, an extension outside the set and a name with
    ''' no extension.
    ''' </summary>
    <Theory>
    <InlineData("a.JPG", True)>
    <InlineData("b.heif", True)>
    <InlineData("c.gif", False)>
    <InlineData("noext", False)>
    Public Sub SupportedExtensionsIgnoreCase(name As String, expected As Boolean)
        Assert.Equal(expected, ExifInspectService.IsSupportedImageFile(name))
    End Sub

    <Fact>
    Public Sub ExpandDroppedPathsRecursesSkipsOptimizedAndDuplicates()
        ' The one-byte files are only listed, never decoded. known.jpg is in the existing set,
        ' both Optimized folders are skipped in any letter case and notes.txt is not an image.
        ' b.PNG comes once though found by recursion and passed directly, loose.webp comes once
        ' though passed twice, and gone.jpg does not exist. That leaves nested and loose.
        Dim root = Path.Combine(_images.Folder, "drop")
        Dim known = _images.MakeFile("drop/known.jpg", {1})
        Dim nested = _images.MakeFile("drop/sub/deep/b.PNG", {1})
        _images.MakeFile("drop/Optimized/skip.jpg", {1})
        _images.MakeFile("drop/sub/OPTIMIZED/skip.webp", {1})
        _images.MakeFile("drop/notes.txt", {1})
        Dim loose = _images.MakeFile("loose.webp", {1})
        Dim existing As New HashSet(Of String) From {Path.GetFullPath(known)}

        Dim result = ExifInspectService.ExpandDroppedPaths({root, loose, loose, nested, Path.Combine(_images.Folder, "gone.jpg")}, existing)

        ' Order is not part of what is checked, so both sides are sorted before comparing.
        Assert.Equal({Path.GetFullPath(nested), Path.GetFullPath(loose)}.OrderBy(Function(p) p), result.OrderBy(Function(p) p))
    End Sub

    ''' <summary>
    ''' A blob error reads as an open failure or a save failure depending on isWriting. A missing
    ''' delegate reads as an unsupported format, and a corrupt-image error is found inside an
    ''' AggregateException. Any other exception's text, here "disk" CRLF "full", is expected to
    ''' appear as "disk full".
    ''' </summary>
    <Theory>
    <InlineData("blob", False, "ファイルを開けませんでした")>
    <InlineData("blob", True, "保存できませんでした")>
    <InlineData("delegate", False, "この形式の画像は読み込めません")>
    <InlineData("wrapped", False, "画像データが壊れているか")>
    <InlineData("io", False, "disk full")>
    Public Sub DescribeImageErrorNamesTheCause(kind As String, isWriting As Boolean, expectedPart As String)
        Dim path = _images.MakeFile("x.jpg", {1, 2, 3})
        Dim ex As Exception
        Select Case kind
            Case "blob" : ex = New MagickBlobErrorException("x")
            Case "delegate" : ex = New MagickMissingDelegateErrorException("x")
            Case "wrapped" : ex = New AggregateException(New MagickCorruptImageErrorException("x"))
            Case Else : ex = New IOException("disk" & vbCrLf & "full")
        End Select

        Assert.Contains(expectedPart, ExifInspectService.DescribeImageError(ex, path, isWriting))
    End Sub
End Class
