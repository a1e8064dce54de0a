Imports System.IO
Imports System.Text
Imports DevExpress.Utils.Svg

Namespace Services
    ''' <summary>
    ''' Hands out the SVG icon for a key (AddFiles, OpenFolder, EngineReady ...), one instance per
    ''' key, kept for reuse. The icon art is missing, so every key gets a blank placeholder SVG.
    ''' </summary>
    Public NotInheritable Class SvgIconHelper
        Private Const PlaceholderSvg As String = "<svg xmlns=""http://www.w3.org/2000/svg"" width=""16"" height=""16"" viewBox=""0 0 16 16""/>"

        Private Shared ReadOnly _icons As New Dictionary(Of String, SvgImage)(StringComparer.Ordinal)

        Private Sub New()
        End Sub

        Public Shared Function GetIcon(iconKey As String) As SvgImage
            Dim icon As SvgImage = Nothing
            If Not _icons.TryGetValue(iconKey, icon) Then
                Using stream As New MemoryStream(Encoding.UTF8.GetBytes(PlaceholderSvg))
                    icon = New SvgImage(stream)
                End Using
                _icons.Add(iconKey, icon)
            End If
            Return icon
        End Function
    End Class
End Namespace
