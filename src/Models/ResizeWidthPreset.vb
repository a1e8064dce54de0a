' Width presets numbered from zero in order, so Original (value zero) is the default.
Namespace Models
    ''' <summary>
    ''' 幅指定プリセット。
    ''' </summary>
    Public Enum ResizeWidthPreset
        Original
        Width1600
        Width1200
        Width800
        Custom
    End Enum
End Namespace
