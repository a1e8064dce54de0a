Imports WebImagePrivacyOptimizer.Models

''' <summary>
''' Covers the OptimizeOptions helpers: quality clamping, effective maximum width, and Clone.
''' </summary>
Public Class OptimizeOptionsTests
    <Theory>
    <InlineData(100, 95)>
    <InlineData(30, 50)>
    <InlineData(80, 80)>
    Public Sub QualityIsClampedTo50Through95(quality As Integer, expected As Integer)
        ' Values outside the range are clamped: 100 becomes 95 and 30 becomes 50. The in-range
        ' value 80 is unchanged.
        Assert.Equal(expected, New OptimizeOptions With {.Quality = quality}.GetClampedQuality())
    End Sub

    ''' <summary>
    ''' Fixed presets ignore CustomMaxWidth, and Original yields 0. Custom uses its own value
    ''' clamped to 100..10000, so 50 becomes 100 and 20000 becomes 10000.
    ''' </summary>
    <Theory>
    <InlineData(ResizeWidthPreset.Original, 1200, 0)>
    <InlineData(ResizeWidthPreset.Width1600, 1200, 1600)>
    <InlineData(ResizeWidthPreset.Width1200, 500, 1200)>
    <InlineData(ResizeWidthPreset.Width800, 1200, 800)>
    <InlineData(ResizeWidthPreset.Custom, 640, 640)>
    <InlineData(ResizeWidthPreset.Custom, 50, 100)>
    <InlineData(ResizeWidthPreset.Custom, 20000, 10000)>
    Public Sub EffectiveMaxWidthFollowsPresetAndClampsCustom(preset As ResizeWidthPreset, custom As Integer, expected As Integer)
        Dim options As New OptimizeOptions With {.ResizePreset = preset, .CustomMaxWidth = custom}
        Assert.Equal(expected, options.GetEffectiveMaxWidth())
    End Sub

    <Fact>
    Public Sub CloneCopiesEveryProperty()
        ' Every settable property gets a non-default value, so a property that Clone forgets
        ' (including one added later) comes back different.
        Dim original As New OptimizeOptions()
        For Each prop In GetType(OptimizeOptions).GetProperties().Where(Function(p) p.CanWrite)
            Dim current = prop.GetValue(original)
            Dim changed As Object
            ' Each supported type gets a value different from the current one: a flipped Boolean,
            ' the integer plus 7, a fixed string, or another enum member.
            If prop.PropertyType Is GetType(Boolean) Then
                changed = Not CBool(current)
            ElseIf prop.PropertyType Is GetType(Integer) Then
                changed = CInt(current) + 7
            ElseIf prop.PropertyType Is GetType(String) Then
                changed = "/tmp/custom-out"
            ElseIf prop.PropertyType.IsEnum Then
                ' Takes the last enum member that differs from the current value, so the property
                ' changes even when its default is the last member.
                changed = [Enum].GetValues(prop.PropertyType).Cast(Of Object)().Last(Function(v) Not v.Equals(current))
            Else
                ' Any other property type fails the test, so this loop has to be extended whenever
                ' such a property is added.
                Throw New NotSupportedException(prop.Name)
            End If
            prop.SetValue(original, changed)
        Next

        Dim copy = original.Clone()

        Assert.NotSame(original, copy)
        ' Checks all public properties, read-only ones included, by value equality.
        For Each prop In GetType(OptimizeOptions).GetProperties()
            Assert.True(Equals(prop.GetValue(original), prop.GetValue(copy)), prop.Name & " was not copied")
        Next
    End Sub
End Class

Public Class ImageItemTests
    <Theory>
    <InlineData(512L, "512 B")>
    <InlineData(1536L, "1.5 KB")>
    <InlineData(5242880L, "5.00 MB")>
    <InlineData(3221225472L, "3.00 GB")>
    <InlineData(-1L, "-")>
    Public Sub FormatByteSizeScalesBy1024(bytes As Long, expected As String)
        ' Scales by 1024 per unit. Values under 1024 show as whole bytes; KB shows one decimal
        ' (1536 gives 1.5 KB); MB and GB show two (5242880 gives 5.00 MB). Negative input gives
        ' "-".
        Assert.Equal(expected, ImageItem.FormatByteSize(bytes))
    End Sub

    ''' <summary>
    ''' The rate is optimized / original − 1, so 500000 / 2000000 − 1 gives −75.0% and 900 / 800 − 1
    ''' gives +12.5%. Sizes: 2000000 / 1048576 ≈ 1.91 MB and 500000 / 1024 ≈ 488.3 KB. A zero
    ''' original or a negative optimized size gives "-", while an optimized size of 0 gives −100.0%.
    ''' </summary>
    <Theory>
    <InlineData(2000000L, 500000L, "1.91 MB", "488.3 KB", "-75.0%")>
    <InlineData(800L, 900L, "800 B", "900 B", "+12.5%")>
    <InlineData(0L, 100L, "-", "100 B", "-")>
    <InlineData(1000L, -1L, "1000 B", "-", "-")>
    <InlineData(1000L, 0L, "1000 B", "0 B", "-100.0%")>
    Public Sub SizeAndReductionTexts(original As Long, optimized As Long, originalText As String, optimizedText As String, rateText As String)
        Dim item As New ImageItem("/x/a.jpg") With {.OriginalSizeBytes = original, .OptimizedSizeBytes = optimized}

        Assert.Equal(originalText, item.OriginalSizeText)
        Assert.Equal(optimizedText, item.OptimizedSizeText)
        Assert.Equal(rateText, item.ReductionRateText)
        ' The numeric rate is NaN exactly when the text shows "-".
        Assert.Equal(rateText = "-", Double.IsNaN(item.ReductionRateValue))
    End Sub

    ''' <summary>
    ''' On completion, GPS removal takes precedence over EXIF removal and is followed by any note in
    ''' the parentheses. On failure, the error message is shown when present, with a generic text
    ''' otherwise.
    ''' </summary>
    <Theory>
    <InlineData(ItemProcessStatus.Completed, True, True, "HEIC→JPEG自動変換", "", "完了（GPS削除済・HEIC→JPEG自動変換）")>
    <InlineData(ItemProcessStatus.Completed, False, True, "", "", "完了（EXIF削除済）")>
    <InlineData(ItemProcessStatus.Completed, False, False, "HEIC→JPEG自動変換", "", "完了（HEIC→JPEG自動変換）")>
    <InlineData(ItemProcessStatus.Completed, False, False, "", "", "完了")>
    <InlineData(ItemProcessStatus.Failed, False, False, "", "壊れています", "失敗: 壊れています")>
    <InlineData(ItemProcessStatus.Failed, False, False, "", "", "エラー")>
    <InlineData(ItemProcessStatus.Canceled, False, False, "", "", "キャンセル")>
    <InlineData(ItemProcessStatus.Ready, False, False, "", "", "準備完了")>
    Public Sub StatusTextPerStatus(status As ItemProcessStatus, gps As Boolean, meta As Boolean, note As String, err As String, expected As String)
        Dim item As New ImageItem("/x/a.jpg") With {
            .Status = status, .GpsWasStripped = gps, .MetadataWasStripped = meta, .StatusNote = note, .ErrorMessage = err}
        Assert.Equal(expected, item.StatusText)
    End Sub

    ''' <summary>
    ''' When the item is Ready, the badge follows PrivacyRisk. Scanning overrides even a GPS risk,
    ''' and Failed and Pending have their own texts regardless of risk.
    ''' </summary>
    <Theory>
    <InlineData(PrivacyRiskLevel.GpsDetected, ItemProcessStatus.Ready, "", "GPS位置情報あり（要削除）")>
    <InlineData(PrivacyRiskLevel.CameraModelDetected, ItemProcessStatus.Ready, "", "カメラ/スマホ機種名あり")>
    <InlineData(PrivacyRiskLevel.MetadataOnly, ItemProcessStatus.Ready, "", "メタデータあり（EXIF等）")>
    <InlineData(PrivacyRiskLevel.Safe, ItemProcessStatus.Ready, "", "安全（メタデータなし）")>
    <InlineData(PrivacyRiskLevel.NotFullyChecked, ItemProcessStatus.Ready, "", "未確認（大容量のため簡易確認）")>
    <InlineData(PrivacyRiskLevel.GpsDetected, ItemProcessStatus.Scanning, "", "スキャン中...")>
    <InlineData(PrivacyRiskLevel.Unknown, ItemProcessStatus.Failed, "読込エラー", "解析不可")>
    <InlineData(PrivacyRiskLevel.Unknown, ItemProcessStatus.Pending, "", "未解析")>
    Public Sub PrivacyBadgeTextPerRisk(risk As PrivacyRiskLevel, status As ItemProcessStatus, err As String, expected As String)
        Dim item As New ImageItem("/x/a.jpg") With {.PrivacyRisk = risk, .Status = status, .ErrorMessage = err}
        Assert.Equal(expected, item.PrivacyBadgeText)
    End Sub

    <Fact>
    Public Sub ResolutionCameraAndCoordinateTexts()
        ' Resolution needs both dimensions, and a whitespace-only camera model displays as "-".
        Dim item As New ImageItem("/x/a.jpg") With {.OriginalWidth = 4000, .CameraModel = " "}
        Assert.Equal("-", item.ResolutionText)
        Assert.Equal("-", item.CameraModelDisplay)

        item.OriginalHeight = 3000
        item.CameraModel = "Maker X1"
        ' With only the latitude set, coordinates do not yet count as present, and their text
        ' stays empty.
        item.GpsLatitude = 35.6812

        Assert.Equal("4000 × 3000", item.ResolutionText)
        Assert.Equal("Maker X1", item.CameraModelDisplay)
        Assert.False(item.HasGpsCoordinates)
        Assert.Equal(String.Empty, item.GpsCoordinatesText)

        item.GpsLongitude = -139.7671
        Assert.True(item.HasGpsCoordinates)
        ' Both values are formatted with six decimals, and the sign is kept.
        Assert.Equal("35.681200, -139.767100", item.GpsCoordinatesText)
    End Sub
End Class

Public Class BatchOptimizeSummaryTests
    <Theory>
    <InlineData(2000000L, 1500000L, 3, "1.91 MB → 1.43 MB（25.0% 軽量化）・GPS削除 3件")>
    <InlineData(1000L, 1125L, 0, "1000 B → 1.1 KB（+12.5% 増加）・GPS削除 0件")>
    <InlineData(0L, 0L, 0, "0 B → 0 B（0.0% 軽量化）・GPS削除 0件")>
    Public Sub HeadlineShowsSizesPercentAndGpsCount(original As Long, optimized As Long, gps As Integer, expected As String)
        ' 1500000 against 2000000 is a 25.0% reduction, shown as 1.91 MB to 1.43 MB. Growth from
        ' 1000 to 1125 shows as +12.5%, with 1125 / 1024 ≈ 1.1 KB. A zero original shows 0.0%
        ' rather than failing.
        Dim summary As New BatchOptimizeSummary With {.TotalOriginalBytes = original, .TotalOptimizedBytes = optimized, .GpsRemovedCount = gps}
        Assert.Equal(expected, summary.BuildHeadlineText())
    End Sub
End Class

Public Class OptimizeProgressInfoTests
    <Theory>
    <InlineData(3, 7, 43)>
    <InlineData(0, 0, 0)>
    <InlineData(9, 7, 100)>
    <InlineData(-1, 7, 0)>
    Public Sub PercentIsRoundedAndClamped(completed As Integer, total As Integer, expected As Integer)
        ' Completed / total × 100 is rounded, so 3 / 7 gives 42.86, which becomes 43. The result
        ' is clamped to 0..100, and a total of 0 gives 0.
        Assert.Equal(expected, New OptimizeProgressInfo With {.CompletedCount = completed, .TotalCount = total}.Percent)
    End Sub
End Class
