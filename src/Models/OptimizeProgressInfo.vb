' Carries one progress report: the completed and total counts, the current file name, a message,
' the item just updated, and a percentage derived from the counts.
Namespace Models


Public Class OptimizeProgressInfo

    Public Property CompletedCount As Integer
    Public Property TotalCount As Integer
    Public Property CurrentFileName As String = String.Empty

    Public Property Message As String = String.Empty

    ''' <summary>
    ''' 今回の完了したItem更新結果。GUI側でUI更新に利用する。
    ''' </summary>
    Public Property UpdatedItem As ImageItem = Nothing


    Public ReadOnly Property Percent As Integer
        Get
            If TotalCount <= 0 Then
                Return 0
            End If
            ' The division is done in Double and CInt rounds the result: 1 of 3 gives 33 and 2 of
            ' 3 gives 67. The clamp keeps the result between 0 and 100 even if CompletedCount is
            ' larger than TotalCount.
            Dim p As Integer = CInt(CompletedCount / TotalCount * 100)
            Return Math.Max(0, Math.Min(100, p))
        End Get
    End Property

End Class
End Namespace
