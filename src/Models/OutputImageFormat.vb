' Five output format choices, implicitly numbered from zero in order, with KeepOriginal last.
Namespace Models
    ''' <summary>
    ''' 出力画像フォーマット。
    ''' </summary>
    Public Enum OutputImageFormat
        WebP
        Avif
        Jpeg
        Png
        KeepOriginal
    End Enum
End Namespace
