' Collects the counts and byte totals of one batch optimization run and derives the saved bytes,
' saved percentage and a one-line headline from them. SavedBytes and SavedPercent are recomputed
' on every read from the two byte totals, so only the totals need to be set before
' BuildHeadlineText is called.
Option Strict On
Option Explicit On

Namespace Models
    Public Class BatchOptimizeSummary
        Public Property TotalCount As Integer
        Public Property SuccessCount As Integer
        Public Property FailedCount As Integer
        Public Property CanceledCount As Integer

        Public Property TotalOriginalBytes As Long
        Public Property TotalOptimizedBytes As Long

        Public Property GpsRemovedCount As Integer
        Public Property MetadataRemovedCount As Integer

        Public Property PrimaryOutputDirectory As String = String.Empty
        Public Property OutputDirectories As New List(Of String)

        Public Property WasCanceled As Boolean
        Public Property Elapsed As TimeSpan

        Public ReadOnly Property SavedBytes As Long
            Get
                Return TotalOriginalBytes - TotalOptimizedBytes
            End Get
        End Property

        Public ReadOnly Property SavedPercent As Double
            Get
                ' Returns 0 when no bytes were recorded, which avoids dividing by zero or by a
                ' negative total.
                If TotalOriginalBytes <= 0 Then Return 0
                ' For example, 1,000,000 original and 750,000 optimized bytes give 250,000 saved
                ' and 25.0; a larger output gives a negative value.
                Return SavedBytes / TotalOriginalBytes * 100.0
            End Get
        End Property

        Public Function BuildHeadlineText() As String
            Dim beforeText = ImageItem.FormatByteSize(TotalOriginalBytes)
            Dim afterText = ImageItem.FormatByteSize(TotalOptimizedBytes)

            Dim pctText As String
            If SavedPercent >= 0 Then
                pctText = String.Format(Globalization.CultureInfo.InvariantCulture, "{0:0.0}% 軽量化", SavedPercent)
            Else
                ' A negative percentage is shown as growth with its absolute value, so -12.34
                ' becomes "+12.3%" before the increase label; invariant culture keeps a period as
                ' the decimal mark.
                pctText = String.Format(Globalization.CultureInfo.InvariantCulture, "+{0:0.0}% 増加", Math.Abs(SavedPercent))
            End If

            Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0} → {1}（{2}）・GPS削除 {3}件",
                beforeText, afterText, pctText, GpsRemovedCount)
        End Function
    End Class
End Namespace
