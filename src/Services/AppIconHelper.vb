Namespace Services
    ''' <summary>
    ''' Gives each form the application's icon. The icon art is missing, so that is the
    ''' executable's own icon.
    ''' </summary>
    Public NotInheritable Class AppIconHelper
        Private Shared _appIcon As Icon

        Private Sub New()
        End Sub

        Public Shared Sub ApplyFormIcon(targetForm As Form)
            If _appIcon Is Nothing Then
                _appIcon = Icon.ExtractAssociatedIcon(Application.ExecutablePath)
            End If
            targetForm.Icon = _appIcon
        End Sub
    End Class
End Namespace
