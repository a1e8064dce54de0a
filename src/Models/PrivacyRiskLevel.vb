' Six risk verdicts, implicitly numbered from zero, so Unknown is the default value of this type.
Namespace Models
    ''' <summary>
    ''' プライバシーリスク列に表示する判定値。
    ''' </summary>
    Public Enum PrivacyRiskLevel
        Unknown
        Safe
        MetadataOnly
        CameraModelDetected
        GpsDetected
        NotFullyChecked
    End Enum
End Namespace
