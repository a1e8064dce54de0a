' Eight processing states, implicitly numbered from zero in declaration order, with Pending first.
Namespace Models
    ''' <summary>
    ''' 一覧に表示するステータス列の値。
    ''' </summary>
    Public Enum ItemProcessStatus
        Pending
        Scanning
        Ready
        Processing
        Completed
        Skipped
        Failed
        Canceled
    End Enum
End Namespace
