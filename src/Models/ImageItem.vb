' Holds everything known about one source image: path-derived names, analysis results (size,
' dimensions, GPS, metadata flags, privacy risk), conversion results and processing status. It
' raises PropertyChanged so bound views refresh. Most setters store through SetField, which
' notifies only when the value really changes. They then also notify the computed display
' properties that read that field; for example, changing OriginalSizeBytes also refreshes
' OriginalSizeText and both reduction-rate properties. Display texts are built on every read from
' the backing fields, never stored. ResetOptimizeResult puts the conversion fields back to their
' defaults before a new conversion.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Runtime.CompilerServices

Namespace Models
''' <summary>
''' 1件の対象画像を表すモデル。
''' 解析結果と変換結果の双方を保持し、
''' パネル表示とサムネイル表示の双方から参照する。
''' </summary>

Public Class ImageItem
    Implements INotifyPropertyChanged

    '=== 入力情報 ===

    Private _sourcePath As String = String.Empty

    ''' <summary>
    ''' These three have no setters; only the SourcePath setter writes them, so they always match
    ''' the current path.
    ''' </summary>
    Private _fileName As String = String.Empty
    Private _sourceDirectory As String = String.Empty
    Private _sourceExtension As String = String.Empty

    '=== 画像情報 ===

    Private _detectedFormat As String = String.Empty
    Private _originalWidth As Integer
    Private _originalHeight As Integer
    Private _originalSizeBytes As Long

    ' GPS
    Private _hasGps As Boolean
    Private _gpsLatitude As Double?
    Private _gpsLongitude As Double?
    Private _gpsSummary As String = String.Empty

    ' カメラ機種
    Private _cameraModel As String = String.Empty
    Private _hasExif As Boolean
    Private _hasIptc As Boolean
    Private _hasXmp As Boolean
    Private _hasTextMetadata As Boolean
    Private _hasColorProfile As Boolean
    Private _orientationDescription As String = String.Empty

    ' プライバシー評価
    Private _privacyRisk As PrivacyRiskLevel = PrivacyRiskLevel.Unknown

    '=== 変換結果 ===

    Private _outputPath As String = String.Empty
    Private _outputFormatLabel As String = String.Empty
    Private _optimizedWidth As Integer
    Private _optimizedHeight As Integer
    ''' <summary>
    ''' -1 means "no conversion result yet". OptimizedSizeText and ReductionRateValue test for &lt;
    ''' 0, so a real zero-byte output still counts as a result. ResetOptimizeResult restores -1.
    ''' </summary>
    Private _optimizedSizeBytes As Long = -1
    Private _gpsWasStripped As Boolean
    Private _metadataWasStripped As Boolean

    '=== ステータス ===

    Private _status As ItemProcessStatus = ItemProcessStatus.Pending
    Private _statusNote As String = String.Empty
    Private _errorMessage As String = String.Empty

    '===== INotifyPropertyChanged =====

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged


    Public Sub New()
    End Sub


    ''' <summary>
    ''' Assigns through the SourcePath setter so the file name, directory and extension are derived
    ''' at once. No handler can be attached yet, so the notifications go nowhere.
    ''' </summary>
    Public Sub New(sourceFilePath As String)
        SourcePath = sourceFilePath
    End Sub


#Region "入力情報"

    Public Property SourcePath As String
        Get
            Return _sourcePath
        End Get
        Set(value As String)
            ' Nothing is turned into an empty string, so the comparison and the Path calls below
            ' never receive Nothing.
            Dim newPath As String = If(value, String.Empty)

            ' The comparison is ordinal, so a path that differs only in letter case counts as a
            ' change and is re-derived and re-notified.
            If String.Equals(_sourcePath, newPath, StringComparison.Ordinal) Then
                Return
            End If

            _sourcePath = newPath
            _fileName = If(String.IsNullOrEmpty(newPath), String.Empty, Path.GetFileName(newPath))
            ' Path.GetDirectoryName returns Nothing for a root path such as "C:\", so the inner If
            ' falls back to an empty string.
            _sourceDirectory = If(Not String.IsNullOrEmpty(newPath), If(Path.GetDirectoryName(newPath), String.Empty), String.Empty)
            ' The extension is lowercased, so "photo.JPG" yields ".jpg". A name without an
            ' extension yields an empty string.
            _sourceExtension = If(String.IsNullOrEmpty(newPath), String.Empty, Path.GetExtension(newPath).ToLowerInvariant())

            ' Notifications are raised only after all four fields are assigned, so a handler
            ' reading FileName or SourceExtension already sees the new values.
            OnPropertyChanged()
            OnPropertyChanged(NameOf(FileName))
            OnPropertyChanged(NameOf(SourceDirectory))
            OnPropertyChanged(NameOf(SourceExtension))
        End Set
    End Property


    Public ReadOnly Property FileName As String
        Get
            Return _fileName
        End Get
    End Property

    Public ReadOnly Property SourceDirectory As String
        Get
            Return _sourceDirectory
        End Get
    End Property


    Public ReadOnly Property SourceExtension As String
        Get
            Return _sourceExtension
        End Get
    End Property

#End Region

#Region "画像情報"

    Public Property DetectedFormat As String
        Get
            Return _detectedFormat
        End Get
        Set(value As String)
            SetField(_detectedFormat, If(value, String.Empty))
        End Set
    End Property


    Public Property OriginalWidth As Integer
        Get
            Return _originalWidth
        End Get
        Set(value As Integer)
            ' ResolutionText reads both width and height, so a change to either one must refresh
            ' it.
            If SetField(_originalWidth, value) Then
                OnPropertyChanged(NameOf(ResolutionText))
            End If
        End Set
    End Property


    Public Property OriginalHeight As Integer
        Get
            Return _originalHeight
        End Get
        Set(value As Integer)
            If SetField(_originalHeight, value) Then
                OnPropertyChanged(NameOf(ResolutionText))
            End If
        End Set
    End Property


    Public Property OriginalSizeBytes As Long
        Get
            Return _originalSizeBytes
        End Get
        Set(value As Long)
            ' The original size is the divisor of the reduction rate, so the rate value and its
            ' text are refreshed along with the size text.
            If SetField(_originalSizeBytes, value) Then
                OnPropertyChanged(NameOf(OriginalSizeText))
                OnPropertyChanged(NameOf(ReductionRateValue))
                OnPropertyChanged(NameOf(ReductionRateText))
            End If
        End Set
    End Property

    ' GPS 情報

    Public Property HasGps As Boolean
        Get
            Return _hasGps
        End Get
        Set(value As Boolean)
            If SetField(_hasGps, value) Then
                OnPropertyChanged(NameOf(PrivacyBadgeText))
                OnPropertyChanged(NameOf(HasAnyMetadata))
            End If
        End Set
    End Property


    Public Property GpsLatitude As Double?
        Get
            Return _gpsLatitude
        End Get
        Set(value As Double?)
            ' HasGpsCoordinates needs both values, so a change to either coordinate refreshes it
            ' and the coordinate text.
            If SetField(_gpsLatitude, value) Then
                OnPropertyChanged(NameOf(HasGpsCoordinates))
                OnPropertyChanged(NameOf(GpsCoordinatesText))
            End If
        End Set
    End Property


    Public Property GpsLongitude As Double?
        Get
            Return _gpsLongitude
        End Get
        Set(value As Double?)
            If SetField(_gpsLongitude, value) Then
                OnPropertyChanged(NameOf(HasGpsCoordinates))
                OnPropertyChanged(NameOf(GpsCoordinatesText))
            End If
        End Set
    End Property


    Public ReadOnly Property HasGpsCoordinates As Boolean
        Get
            ' If only one of latitude or longitude is set, this is False and GpsCoordinatesText is
            ' empty.
            Return _gpsLatitude.HasValue AndAlso _gpsLongitude.HasValue
        End Get
    End Property


    Public ReadOnly Property GpsCoordinatesText As String
        Get

            If Not HasGpsCoordinates Then
                Return String.Empty
            End If

            ' The invariant culture keeps "." as the decimal separator whatever the UI culture is.
            ' Latitude 35.6812 and longitude 139.7671 give "35.681200, 139.767100".
            Return String.Format(CultureInfo.InvariantCulture, "{0:0.000000}, {1:0.000000}", _gpsLatitude.Value, _gpsLongitude.Value)

        End Get
    End Property


    Public Property GpsSummary As String

        Get
            Return _gpsSummary
        End Get
        Set(value As String)
            SetField(_gpsSummary, If(value, String.Empty))
        End Set
    End Property

    ' カメラ情報

    Public Property CameraModel As String

        Get
            Return _cameraModel
        End Get
        Set(value As String)
            If SetField(_cameraModel, If(value, String.Empty)) Then
                OnPropertyChanged(NameOf(CameraModelDisplay))
            End If
        End Set
    End Property


    Public Property HasExif As Boolean

        Get
            Return _hasExif
        End Get
        Set(value As Boolean)
            If SetField(_hasExif, value) Then
                OnPropertyChanged(NameOf(HasAnyMetadata))
            End If
        End Set
    End Property


    Public Property HasIptc As Boolean

        Get
            Return _hasIptc
        End Get
        Set(value As Boolean)
            If SetField(_hasIptc, value) Then
                OnPropertyChanged(NameOf(HasAnyMetadata))
            End If
        End Set
    End Property


    Public Property HasXmp As Boolean

        Get
            Return _hasXmp
        End Get
        Set(value As Boolean)
            If SetField(_hasXmp, value) Then
                OnPropertyChanged(NameOf(HasAnyMetadata))
            End If
        End Set
    End Property


    Public Property HasTextMetadata As Boolean
        Get
            Return _hasTextMetadata
        End Get
        Set(value As Boolean)
            If SetField(_hasTextMetadata, value) Then
                OnPropertyChanged(NameOf(HasAnyMetadata))
            End If
        End Set
    End Property


    Public Property HasColorProfile As Boolean
        Get
            Return _hasColorProfile
        End Get
        Set(value As Boolean)
            ' The color profile is not part of HasAnyMetadata, so only its own notification is
            ' raised.
            SetField(_hasColorProfile, value)
        End Set
    End Property


    Public Property OrientationDescription As String

        Get
            Return _orientationDescription
        End Get
        Set(value As String)
            SetField(_orientationDescription, If(value, String.Empty))
        End Set
    End Property

#End Region

#Region "プライバシー評価"

    Public Property PrivacyRisk As PrivacyRiskLevel

        Get
            Return _privacyRisk
        End Get
        Set(value As PrivacyRiskLevel)
            If SetField(_privacyRisk, value) Then
                OnPropertyChanged(NameOf(PrivacyBadgeText))
            End If
        End Set
    End Property

#End Region

#Region "変換結果"

    Public Property OutputPath As String
        Get
            Return _outputPath
        End Get
        Set(value As String)
            SetField(_outputPath, If(value, String.Empty))
        End Set
    End Property


    Public Property OutputFormatLabel As String
        Get
            Return _outputFormatLabel
        End Get
        Set(value As String)
            SetField(_outputFormatLabel, If(value, String.Empty))
        End Set
    End Property


    Public Property OptimizedWidth As Integer
        Get
            Return _optimizedWidth
        End Get
        Set(value As Integer)
            SetField(_optimizedWidth, value)
        End Set
    End Property


    Public Property OptimizedHeight As Integer
        Get
            Return _optimizedHeight
        End Get
        Set(value As Integer)
            SetField(_optimizedHeight, value)
        End Set
    End Property


    Public Property OptimizedSizeBytes As Long
        Get
            Return _optimizedSizeBytes
        End Get
        Set(value As Long)
            If SetField(_optimizedSizeBytes, value) Then
                OnPropertyChanged(NameOf(OptimizedSizeText))
                OnPropertyChanged(NameOf(ReductionRateValue))
                OnPropertyChanged(NameOf(ReductionRateText))
            End If
        End Set
    End Property


    Public Property GpsWasStripped As Boolean
        Get
            Return _gpsWasStripped
        End Get
        Set(value As Boolean)

            ' The stripped flags only change the text shown for a Completed status, so StatusText
            ' is refreshed.
            If SetField(_gpsWasStripped, value) Then
                OnPropertyChanged(NameOf(StatusText))
            End If
        End Set
    End Property


    Public Property MetadataWasStripped As Boolean
        Get
            Return _metadataWasStripped
        End Get
        Set(value As Boolean)
            If SetField(_metadataWasStripped, value) Then
                OnPropertyChanged(NameOf(StatusText))
            End If
        End Set
    End Property

#End Region

#Region "ステータス"

    Public Property Status As ItemProcessStatus

        Get
            Return _status
        End Get
        Set(value As ItemProcessStatus)
            ' PrivacyBadgeText shows a scanning label while the status is Scanning, so a status
            ' change refreshes the badge as well as the status text.
            If SetField(_status, value) Then
                OnPropertyChanged(NameOf(StatusText))
                OnPropertyChanged(NameOf(PrivacyBadgeText))
            End If
        End Set
    End Property


    Public Property StatusNote As String
        Get
            Return _statusNote
        End Get
        Set(value As String)
            If SetField(_statusNote, If(value, String.Empty)) Then
                OnPropertyChanged(NameOf(StatusText))
            End If
        End Set
    End Property


    Public Property ErrorMessage As String

        Get
            Return _errorMessage
        End Get
        Set(value As String)
            ' The error text appears in the Failed status text and decides the badge fallback for
            ' an unknown risk, so both are refreshed.
            If SetField(_errorMessage, If(value, String.Empty)) Then
                OnPropertyChanged(NameOf(StatusText))
                OnPropertyChanged(NameOf(PrivacyBadgeText))
            End If
        End Set
    End Property

#End Region

#Region "表示補助プロパティ"


    Public ReadOnly Property HasAnyMetadata As Boolean
        Get
            ' The color profile and the camera model are not counted here; only the GPS, EXIF,
            ' IPTC, XMP and text-metadata flags are.
            Return _hasGps OrElse _hasExif OrElse _hasIptc OrElse _hasXmp OrElse _hasTextMetadata
        End Get
    End Property


    Public ReadOnly Property ResolutionText As String
        Get

            ' Both dimensions must be positive. The default of 0 (not yet analysed) shows "-".
            If _originalWidth > 0 AndAlso _originalHeight > 0 Then
                Return String.Format(CultureInfo.InvariantCulture, "{0} × {1}", _originalWidth, _originalHeight)
            End If

            Return "-"

        End Get
    End Property


    Public ReadOnly Property OriginalSizeText As String
        Get

            ' A zero original size also shows "-", unlike OptimizedSizeText, where 0 is a valid
            ' result.
            If _originalSizeBytes <= 0 Then
                Return "-"
            End If

            Return FormatByteSize(_originalSizeBytes)
        End Get
    End Property


    Public ReadOnly Property OptimizedSizeText As String

        Get

            If _optimizedSizeBytes < 0 Then
                Return "-"
            End If

            Return FormatByteSize(_optimizedSizeBytes)
        End Get
    End Property


    Public ReadOnly Property ReductionRateValue As Double

        Get
            ' Returns NaN instead of dividing when there is no result yet or the original size is
            ' not positive. This keeps division by zero out of the formula.
            If _optimizedSizeBytes < 0 OrElse _originalSizeBytes <= 0 Then
                Return Double.NaN
            End If

            ' The Long values are divided with "/", which gives a Double. An original of 2,000,000
            ' bytes and an output of 500,000 gives 75.0. An output larger than the original gives
            ' a negative value.
            Return (_originalSizeBytes - _optimizedSizeBytes) / _originalSizeBytes * 100.0R
        End Get
    End Property


    Public ReadOnly Property ReductionRateText As String

        Get
            Dim rate = ReductionRateValue

            If Double.IsNaN(rate) Then
                Return "-"
            End If
            ' The sign is reversed for display: a shrink of 75 shows "-75.0%", and a rate of -10
            ' (the output grew by 10%) shows "+10.0%". A rate of exactly 0 shows "-0.0%".
            If rate >= 0 Then
                Return String.Format(CultureInfo.InvariantCulture, "-{0:0.0}%", rate)
            Else
                Return String.Format(CultureInfo.InvariantCulture, "+{0:0.0}%", Math.Abs(rate))
            End If

        End Get
    End Property


    Public ReadOnly Property CameraModelDisplay As String
        Get
            If String.IsNullOrWhiteSpace(_cameraModel) Then
                Return "-"
            End If
            Return _cameraModel
        End Get
    End Property


    Public ReadOnly Property PrivacyBadgeText As String
        Get

            ' While scanning, this label wins over any risk level set earlier.
            If _status = ItemProcessStatus.Scanning Then
                Return "スキャン中..."
            End If

            Select Case _privacyRisk
                Case PrivacyRiskLevel.GpsDetected
                    Return "GPS位置情報あり（要削除）"
                Case PrivacyRiskLevel.CameraModelDetected
                    Return "カメラ/スマホ機種名あり"
                Case PrivacyRiskLevel.MetadataOnly
                    Return "メタデータあり（EXIF等）"
                Case PrivacyRiskLevel.Safe
                    Return "安全（メタデータなし）"
                Case PrivacyRiskLevel.NotFullyChecked
                    Return "未確認（大容量のため簡易確認）"
                ' The Unknown level and any unlisted value end up here. A non-empty error message
                ' separates a failed analysis from one that has not run yet.
                Case Else
                    If Not String.IsNullOrEmpty(_errorMessage) Then
                        Return "解析不可"
                    End If
                    Return "未解析"
            End Select

        End Get
    End Property


    Public ReadOnly Property StatusText As String
        Get
            Select Case _status
                Case ItemProcessStatus.Pending
                    Return "待機中"
                Case ItemProcessStatus.Scanning
                    Return "解析中..."
                Case ItemProcessStatus.Ready
                    Return "準備完了"
                Case ItemProcessStatus.Processing
                    Return "変換中..."
                Case ItemProcessStatus.Completed
                    ' The note is prefixed with "・" so it can follow the stripped label inside the
                    ' brackets. GPS stripping takes precedence over metadata stripping when both
                    ' flags are set.
                    Dim noteText As String = If(String.IsNullOrEmpty(_statusNote), String.Empty, $"・{_statusNote}")
                    If _gpsWasStripped Then
                        Return $"完了（GPS削除済{noteText}）"
                    ElseIf _metadataWasStripped Then
                        Return $"完了（EXIF削除済{noteText}）"
                    ElseIf Not String.IsNullOrEmpty(_statusNote) Then
                        Return $"完了（{_statusNote}）"
                    Else
                        Return "完了"
                    End If
                Case ItemProcessStatus.Skipped
                    Return If(String.IsNullOrEmpty(_statusNote), "スキップ", $"スキップ（{_statusNote}）")
                Case ItemProcessStatus.Canceled
                    Return "キャンセル"
                Case ItemProcessStatus.Failed
                    Return If(String.IsNullOrEmpty(_errorMessage), "エラー", $"失敗: {_errorMessage}")
                Case Else
                    Return "-"
            End Select
        End Get
    End Property

#End Region

    ''' <summary>
    ''' 最適化結果をクリアする。
    ''' 再変換やサイズ再入力時に使う。
    ''' </summary>
    Public Sub ResetOptimizeResult()

        ' Each assignment goes through its property setter, so notifications fire only for the
        ' values that actually change.
        OutputPath = String.Empty
        OutputFormatLabel = String.Empty
        OptimizedWidth = 0
        OptimizedHeight = 0
        OptimizedSizeBytes = -1
        GpsWasStripped = False
        MetadataWasStripped = False
        StatusNote = String.Empty
        ErrorMessage = String.Empty

        ' Only an item whose analysis set a risk level goes back to Ready. An item whose risk is
        ' still Unknown keeps its current status.
        If PrivacyRisk <> PrivacyRiskLevel.Unknown Then
            Status = ItemProcessStatus.Ready
        End If

    End Sub


    ''' <summary>
    ''' Uses 1024-based steps with a fixed number of decimals for each unit. 500 gives "500 B", 1536
    ''' gives "1.5 KB", and 5,242,880 gives "5.00 MB". A negative input gives "-".
    ''' </summary>
    Public Shared Function FormatByteSize(bytes As Long) As String
        If bytes < 0 Then
            Return "-"
        End If

        If bytes < 1024 Then
            Return String.Format(CultureInfo.InvariantCulture, "{0} B", bytes)
        End If

        Dim kb As Double = bytes / 1024.0R
        If kb < 1024 Then
            Return String.Format(CultureInfo.InvariantCulture, "{0:0.0} KB", kb)
        End If

        Dim mb As Double = kb / 1024.0R
        If mb < 1024 Then
            Return String.Format(CultureInfo.InvariantCulture, "{0:0.00} MB", mb)
        End If

        Dim gb As Double = mb / 1024.0R
        Return String.Format(CultureInfo.InvariantCulture, "{0:0.00} GB", gb)

    End Function


    ''' <summary>
    ''' CallerMemberName fills in the name of the calling property setter. The Boolean result lets
    ''' that setter raise notifications for its dependent properties only when the value really
    ''' changed.
    ''' </summary>
    Private Function SetField(Of T)(ByRef field As T, value As T, <CallerMemberName> Optional propertyName As String = Nothing) As Boolean

        ' The default equality comparer also handles the Nullable(Of Double) coordinates and the
        ' enum fields. Setting an equal value returns False and raises nothing.
        If EqualityComparer(Of T).Default.Equals(field, value) Then
            Return False
        End If

        field = value
        OnPropertyChanged(propertyName)
        Return True
    End Function

    ''' <summary>
    ''' Called with no argument, as in the SourcePath setter, CallerMemberName reports the calling
    ''' property's own name.
    ''' </summary>
    Protected Sub OnPropertyChanged(<CallerMemberName> Optional propertyName As String = Nothing)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub


End Class
End Namespace
