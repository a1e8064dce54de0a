' Holds the conversion settings as the user entered them. GetEffectiveMaxWidth and
' GetClampedQuality turn the raw values into the width and quality to apply, and leave the stored
' properties unchanged. Clone copies all ten properties into a new instance, so later edits to one
' instance do not affect the other.
Namespace Models


Public Class OptimizeOptions

    Public Property OutputFormat As OutputImageFormat = OutputImageFormat.WebP
    Public Property ResizePreset As ResizeWidthPreset = ResizeWidthPreset.Original
    Public Property CustomMaxWidth As Integer = 1200
    Public Property DoNotEnlarge As Boolean = True
    Public Property Quality As Integer = 80
    Public Property StripMetadata As Boolean = True
    Public Property PreserveColorProfile As Boolean = True
    Public Property UseSourceOptimizedSubfolder As Boolean = True
    Public Property CustomOutputDirectory As String = String.Empty
    Public Property MaxDegreeOfParallelism As Integer = 0

    ''' <summary>
    ''' 実際に適用するリサイズ幅（0=リサイズなし、それ以外の値はピクセル幅）
    ''' </summary>
    Public Function GetEffectiveMaxWidth() As Integer

        Select Case ResizePreset
            Case ResizeWidthPreset.Width1600
                Return 1600
            Case ResizeWidthPreset.Width1200
                Return 1200
            Case ResizeWidthPreset.Width800
                Return 800
            Case ResizeWidthPreset.Custom
                ' A custom width is kept between 100 and 10000: 50 becomes 100, 20000 becomes
                ' 10000, and 1200 stays 1200. The Original preset and any unlisted value give 0,
                ' meaning no resize.
                Return Math.Max(100, Math.Min(10000, CustomMaxWidth))
            Case Else
                Return 0
        End Select

    End Function


    Public Function GetClampedQuality() As Integer
        ' Quality is kept between 50 and 95: 100 becomes 95 and 30 becomes 50.
        Return Math.Max(50, Math.Min(95, Quality))
    End Function


    Public Function Clone() As OptimizeOptions

        Return New OptimizeOptions With {
            .OutputFormat = OutputFormat,
            .ResizePreset = ResizePreset,
            .CustomMaxWidth = CustomMaxWidth,
            .DoNotEnlarge = DoNotEnlarge,
            .Quality = Quality,
            .StripMetadata = StripMetadata,
            .PreserveColorProfile = PreserveColorProfile,
            .UseSourceOptimizedSubfolder = UseSourceOptimizedSubfolder,
            .CustomOutputDirectory = CustomOutputDirectory,
            .MaxDegreeOfParallelism = MaxDegreeOfParallelism
        }

    End Function


End Class
End Namespace
