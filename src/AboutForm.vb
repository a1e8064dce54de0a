' Shows the application's About dialog with its version number, banner icon and web links. The
' constructor fills in the version text and icon once the designer controls exist. The Load
' handler places the form relative to its owner. Clicking either hyperlink opens its target
' through the shell, and any launch error appears in a message box.
Imports System.Globalization
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports WebImagePrivacyOptimizer.Services

''' <summary>
''' AboutForm: バージョン・ライセンス・著作権情報を表示するダイアログフォーム
''' </summary>
Public Class AboutForm
    Inherits XtraForm

    ''' <summary>
    ''' コンストラクタ: コンポーネント初期化およびバージョン情報の設定
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        AppIconHelper.ApplyFormIcon(Me)
        ' Must follow InitializeComponent, because it writes to designer-created labels.
        Me.InitializeAboutDetails()
    End Sub

    Private Sub AboutForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Positioning waits for Load because Owner is assigned only when the form is shown.
        FormLocationHelper.ApplyChildFormLocation(Me, Me.Owner)
    End Sub

    ''' <summary>
    ''' バージョン情報の設定
    ''' </summary>
    Private Sub InitializeAboutDetails()
        Dim version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
        If version IsNot Nothing Then
            lblVersion.Text = String.Format(CultureInfo.InvariantCulture, "バージョン {0}.{1}.{2}", version.Major, version.Minor, version.Build)
        End If
        lblBannerIcon.ImageOptions.SvgImage = SvgIconHelper.GetIcon("ShieldPrivacyWhite")
        lblBannerIcon.ImageOptions.SvgImageSize = New Size(36, 36)
        lblBannerIcon.ImageAlignToText = ImageAlignToText.LeftCenter
    End Sub

    ''' <summary>
    ''' ハイパーリンク（hlkLatestVersion、hlkOfficialSite）のクリック処理
    ''' </summary>
    ''' <param name="sender">イベント発生元オブジェクト</param>
    ''' <param name="e">リンククリックイベント引数</param>
    Private Sub hlkLinks_HyperlinkClick(sender As Object,
                                        e As HyperlinkClickEventArgs) _
                                       Handles hlkLatestVersion.HyperlinkClick,
                                               hlkOfficialSite.HyperlinkClick
        Dim target As String = e.Link
        ' A blank link target is ignored and nothing is started.
        If String.IsNullOrWhiteSpace(target) Then Return
        Try
            ' UseShellExecute lets the shell open the URL in the default browser instead of
            ' treating it as an executable.
            Dim psi As New ProcessStartInfo(target) With {
                .UseShellExecute = True
            }
            Using p As Process = Process.Start(psi)
            End Using
        Catch ex As Exception
            ' Launch failures are reported here rather than raised out of the click handler.
            XtraMessageBox.Show(Me,
                                "ブラウザを起動できませんでした。" & Environment.NewLine & ex.Message,
                                "リンク起動エラー",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation)
        End Try
    End Sub
End Class
