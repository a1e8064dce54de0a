' Persists a main form's position, size and maximized state in an XML file under the user's local
' application data folder, and keeps forms reachable across several monitors with differing DPI.
' Saving stores the physical top-left point with the size divided by the DPI scale; restoring
' multiplies it back, clamps it to the virtual screen, calls FormLocationAdjustment, and only then
' re-applies maximization. FormLocationAdjustment moves or shrinks a form through
' FitIntoWorkingArea only when no monitor shows a usable title bar, or when an oversized form
' sticks out. Child dialogs are placed separately, offset from their owner.
Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports System.Xml.Linq

Namespace Services
    ''' <summary>
    ''' フォームの表示位置・サイズの保存/復元および多画面・DPI補正を扱うヘルパー。
    ''' </summary>
    Public NotInheritable Class FormLocationHelper
        ''' <summary>
        ''' AppDataLocal 配下に作る製品個別サブフォルダ名。
        ''' </summary>
        Private Const AppFolderName As String = "WebImagePrivacyOptimizer"

        ''' <summary>
        ''' ウィンドウ状態を保存する XML ファイル名。
        ''' </summary>
        Private Const SettingsFileName As String = "window_state.xml"

        ''' <summary>
        ''' 子フォーム初期表示時に親メインフォームの左上から右下方向へ少しずらす量 (論理ピクセル)。
        ''' </summary>
        Private Const ChildOffsetLogicalPx As Double = 80.0

        ''' <summary>
        ''' 「タイトルバーが操作可能」と判定するために必要な最低幅。
        ''' 閉じる/最小化/最大化ボタンを操作できるだけの横幅を確保する目安。
        ''' </summary>
        Private Const MinVisibleTitleWidthPx As Integer = 100

        ''' <summary>
        ''' タイトルバーとして判定する縦範囲。一般的なタイトルバー高さ相当。
        ''' </summary>
        Private Const TitleCheckHeightPx As Integer = 40

        ''' <summary>
        ''' インスタンス生成を禁止するためプライベートコンストラクタ。
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' ウィンドウ状態保存用 XML ファイルのフルパスを返します。
        ''' %LOCALAPPDATA%\WELDALIA\WebImagePrivacyOptimizer\window_state.xml
        ''' </summary>
        Public Shared Function GetSettingsFilePath() As String
            ' The path combines the local application data folder with a vendor subfolder, the
            ' application folder and the file name. Saving creates the folders; restoring only
            ' reads the file if it exists.
            Return Path.Combine(
                Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
                "WELDALIA",
                AppFolderName,
                SettingsFileName)
        End Function

        ''' <summary>
        ''' Form の現在の DPI スケールを取得します。DPI が取得できない場合は Windows 標準の 96 DPI を基準とします。
        ''' </summary>
        Public Shared Function GetDpiScale(targetForm As Form) As Double
            If targetForm Is Nothing Then Return 1.0
            ' The cast throws if the form is not an XtraForm, so every caller must pass DevExpress
            ' forms. For example, 144 DPI gives a scale of 1.5.
            Dim dpi As Integer = DirectCast(targetForm, DevExpress.XtraEditors.XtraForm).DeviceDpi
            ' A missing or non-positive DPI is treated as 96, which yields a scale of exactly 1.0.
            If dpi <= 0 Then dpi = 96
            Return dpi / 96.0
        End Function

        ''' <summary>
        ''' 通常状態のフォーム左上座標・論理サイズ・最大化状態を AppDataLocal へ保存します。
        ''' </summary>
        Public Shared Sub SaveMainFormBounds(targetForm As Form)
            If targetForm Is Nothing Then Return
            ' Minimized bounds are not a usable placement, so this returns early and the
            ' previously saved file stays untouched.
            If targetForm.WindowState = FormWindowState.Minimized Then Return

            Try
                Dim isMaximized As Boolean = (targetForm.WindowState = FormWindowState.Maximized)
                ' While maximized, RestoreBounds supplies the normal-state rectangle to return to,
                ' and the separate flag records the maximization.
                Dim targetBounds As Rectangle = If(isMaximized, targetForm.RestoreBounds, targetForm.Bounds)

                Dim scale As Double = GetDpiScale(targetForm)
                ' Only the size is made DPI-independent, while X and Y stay physical. For example,
                ' 1800 px at scale 1.5 is saved as 1200.
                Dim logicalWidth As Integer = CInt(targetBounds.Width / scale)
                Dim logicalHeight As Integer = CInt(targetBounds.Height / scale)
                If logicalWidth <= 0 OrElse logicalHeight <= 0 Then Return

                Dim filePath As String = GetSettingsFilePath()
                Dim directoryPath As String = Path.GetDirectoryName(filePath)
                ' CreateDirectory also creates any missing intermediate folders, such as the
                ' vendor folder.
                If Not String.IsNullOrEmpty(directoryPath) AndAlso Not Directory.Exists(directoryPath) Then
                    Directory.CreateDirectory(directoryPath)
                End If

                ' Values are written with the invariant culture so that the invariant TryParse in
                ' RestoreMainFormBounds reads them back regardless of the user's locale.
                Dim doc As New XDocument(New XElement("WindowState",
                    New XElement("X", targetBounds.X.ToString(CultureInfo.InvariantCulture)),
                    New XElement("Y", targetBounds.Y.ToString(CultureInfo.InvariantCulture)),
                    New XElement("LogicalWidth", logicalWidth.ToString(CultureInfo.InvariantCulture)),
                    New XElement("LogicalHeight", logicalHeight.ToString(CultureInfo.InvariantCulture)),
                    New XElement("Maximized", If(isMaximized, "true", "false"))))
                doc.Save(filePath)
            Catch
                ' 保存失敗はサイレントに無視する（UI は阻害しない）。
            End Try
        End Sub

        ''' <summary>
        ''' AppDataLocal に保存されたウィンドウ状態を読み込み、フォームへ反映します。
        ''' </summary>
        Public Shared Function RestoreMainFormBounds(targetForm As Form) As Boolean
            If targetForm Is Nothing Then Return False

            Dim filePath As String = GetSettingsFilePath()
            ' A False result tells the caller to keep the form's default placement.
            If Not File.Exists(filePath) Then Return False

            Try
                Dim doc As XDocument = XDocument.Load(filePath)
                Dim root As XElement = doc.Root
                If root Is Nothing Then Return False

                ' CStr on a missing element yields Nothing, which TryParse rejects, so any absent
                ' field makes the method return False.
                Dim xStr As String = CStr(root.Element("X"))
                Dim yStr As String = CStr(root.Element("Y"))
                Dim logicalWStr As String = CStr(root.Element("LogicalWidth"))
                Dim logicalHStr As String = CStr(root.Element("LogicalHeight"))

                Dim x, y, logicalW, logicalH As Integer
                If Not Integer.TryParse(xStr, NumberStyles.Integer, CultureInfo.InvariantCulture, x) OrElse
                   Not Integer.TryParse(yStr, NumberStyles.Integer, CultureInfo.InvariantCulture, y) OrElse
                   Not Integer.TryParse(logicalWStr, NumberStyles.Integer, CultureInfo.InvariantCulture, logicalW) OrElse
                   Not Integer.TryParse(logicalHStr, NumberStyles.Integer, CultureInfo.InvariantCulture, logicalH) Then
                    Return False
                End If

                ' A stored size below 400 by 300 logical pixels is rejected as implausible, rather
                ' than restoring a tiny window.
                If logicalW < 400 OrElse logicalH < 300 Then Return False

                Dim virtualScreen As Rectangle = SystemInformation.VirtualScreen
                Dim scale As Double = GetDpiScale(targetForm)
                ' For example, 1200 logical at scale 1.25 becomes 1500 physical pixels, capped at
                ' the virtual screen width. The Max(1, ...) keeps the cap positive.
                Dim width As Integer = CInt(Math.Min(Math.Max(1, virtualScreen.Width), Math.Round(logicalW * scale)))
                Dim height As Integer = CInt(Math.Min(Math.Max(1, virtualScreen.Height), Math.Round(logicalH * scale)))

                ' MinimumSize is applied after the screen cap, so a large minimum can still make
                ' the form wider than the virtual screen.
                If targetForm.MinimumSize.Width > 0 Then
                    width = Math.Max(width, targetForm.MinimumSize.Width)
                End If
                If targetForm.MinimumSize.Height > 0 Then
                    height = Math.Max(height, targetForm.MinimumSize.Height)
                End If

                ' The virtual screen is the bounding box of all monitors and includes the gaps
                ' between them. A point clamped here can still lie on no monitor, which
                ' FormLocationAdjustment handles.
                x = Math.Max(virtualScreen.Left, Math.Min(x, virtualScreen.Right - 1))
                y = Math.Max(virtualScreen.Top, Math.Min(y, virtualScreen.Bottom - 1))

                ' Manual start position is required; otherwise Windows Forms replaces the Location
                ' set below when the form is shown.
                targetForm.StartPosition = FormStartPosition.Manual
                targetForm.Size = New Size(width, height)
                targetForm.Location = New Point(x, y)
                ' The normal bounds are corrected before maximizing, so the size the form later
                ' restores to is already on-screen.
                FormLocationAdjustment(targetForm)

                ' Only a case-insensitive "true" maximizes; a missing element or any other text
                ' leaves the normal state.
                If String.Equals(CStr(root.Element("Maximized")), "true", StringComparison.OrdinalIgnoreCase) Then
                    targetForm.WindowState = FormWindowState.Maximized
                End If

                Return True
            Catch
                ' Malformed XML, I/O errors or a failed cast all end here and report False.
                Return False
            End Try
        End Function

        ''' <summary>
        ''' フォームが「タイトルバーが操作可能な状態で表示されているモニタ」に収まっていることを保証します。
        ''' 収まっているならそのまま、いずれの画面にも「閉じる/最小化/最大化ボタンが操作可能な形」で表示されていない
        ''' または画面サイズより大きい場合は、（見失うと危険なので）画面内に収まるよう位置とサイズを補正する。
        ''' </summary>
        Public Shared Sub FormLocationAdjustment(targetForm As Form)
            If targetForm Is Nothing Then Return

            Dim screens As Screen() = Screen.AllScreens
            If screens Is Nothing OrElse screens.Length = 0 Then Return

            Dim formRect As Rectangle = New Rectangle(targetForm.Location, targetForm.Size)
            ' The checked strip is the form's top 40 px, or its whole height if shorter, and at
            ' least 1 px.
            Dim titleBarCheckArea As Rectangle = New Rectangle(
                formRect.Left,
                formRect.Top,
                formRect.Width,
                Math.Min(TitleCheckHeightPx, Math.Max(1, formRect.Height)))

            Dim hasUsableScreen As Boolean = False
            Dim usableWorkingArea As Rectangle = Rectangle.Empty
            For Each screen As Screen In screens
                Dim workingArea As Rectangle = screen.WorkingArea
                Dim titleBarVisible As Rectangle = Rectangle.Intersect(workingArea, titleBarCheckArea)
                ' A monitor qualifies when at least 100 px (or the full form width, if narrower)
                ' and 16 px of the strip lie in its working area, and the form's top is no more
                ' than 8 px above that area. For example, a 1000 px form with only 50 px inside a
                ' screen fails. The first qualifying screen in AllScreens order wins.
                If titleBarVisible.Width >= Math.Min(MinVisibleTitleWidthPx, formRect.Width) AndAlso
                   titleBarVisible.Height >= 16 AndAlso
                   formRect.Top >= workingArea.Top - 8 Then
                    hasUsableScreen = True
                    usableWorkingArea = workingArea
                    Exit For
                End If
            Next

            ' On a usable screen, a partly off-screen form is left alone unless it is also larger
            ' than that working area.
            If hasUsableScreen Then
                ' タイトルバー操作可能な画面がある。
                ' フォームが画面より大きく、かつ四隅のいずれかが画面外にある場合はリサイズする。
                If (formRect.Width > usableWorkingArea.Width OrElse formRect.Height > usableWorkingArea.Height) AndAlso
                   Not AreAllCornersOnScreens(formRect, screens) Then
                    FitIntoWorkingArea(targetForm, formRect, usableWorkingArea)
                End If
            Else
                ' タイトルバー操作可能な画面が一枚も無い → サイズ修正してでも見失わない形に補正する。
                ' 見失い防止のため、最後のフォールバックとして必ず何らかの画面に収める。
                Dim fallbackScreen As Screen = Screen.FromRectangle(formRect)
                If fallbackScreen Is Nothing Then fallbackScreen = Screen.PrimaryScreen
                FitIntoWorkingArea(targetForm, formRect, fallbackScreen.WorkingArea)
            End If
        End Sub

        ''' <summary>
        ''' フォームが指定ワーキングエリアに収まるよう、必要に応じサイズを縮小した上で座標補正します。
        ''' </summary>
        Private Shared Sub FitIntoWorkingArea(targetForm As Form, rect As Rectangle, area As Rectangle)
            ' The form only ever shrinks here, to the area's size, and Size is assigned only when
            ' it actually changes.
            Dim fitWidth As Integer = Math.Min(targetForm.Width, area.Width)
            Dim fitHeight As Integer = Math.Min(targetForm.Height, area.Height)
            If fitWidth <> targetForm.Width OrElse fitHeight <> targetForm.Height Then
                targetForm.Size = New Size(fitWidth, fitHeight)
            End If

            ' The left edge is clamped to the range from area.Left to area.Right minus fitWidth.
            ' For example, in a 0 to 1920 area, Left 1500 with width 800 becomes 1120, and Left
            ' -300 becomes 0.
            Dim x As Integer = Math.Max(area.Left, Math.Min(rect.Left, area.Right - fitWidth))
            Dim y As Integer = Math.Max(area.Top, Math.Min(rect.Top, area.Bottom - fitHeight))
            targetForm.Location = New Point(x, y)
        End Sub

        ''' <summary>
        ''' 矩形の四隅がすべていずれかの画面のワーキングエリア内に収まっているかを返します。
        ''' </summary>
        Private Shared Function AreAllCornersOnScreens(rect As Rectangle, screens As Screen()) As Boolean
            ' Right and Bottom are exclusive, so subtracting 1 gives the last pixel inside the
            ' rectangle.
            Dim corners As Point() = {
                New Point(rect.Left, rect.Top),
                New Point(rect.Right - 1, rect.Top),
                New Point(rect.Left, rect.Bottom - 1),
                New Point(rect.Right - 1, rect.Bottom - 1)
            }

            ' Each corner may sit on a different monitor, but a corner falling in a gap between
            ' monitors of unequal size makes the result False.
            For Each corner As Point In corners
                Dim inAnyScreen As Boolean = False
                For Each screen As Screen In screens
                    If screen.WorkingArea.Contains(corner) Then
                        inAnyScreen = True
                        Exit For
                    End If
                Next
                If Not inAnyScreen Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' 親フォームに対する子フォームの表示位置を、親左上から右下方向へ約 80 論理ピクセルずらして補正します。
        ''' </summary>
        Public Shared Sub ApplyChildFormLocation(childForm As Form, ownerForm As Form)
            If childForm Is Nothing Then Return
            childForm.StartPosition = FormStartPosition.Manual

            If ownerForm Is Nothing Then
                ' Without an owner, the child is centered on its own monitor. Max(0, ...) pins a
                ' child larger than the area to the area's top-left.
                Dim screenArea As Rectangle = Screen.FromControl(childForm).WorkingArea
                Dim fallbackX As Integer = screenArea.Left + Math.Max(0, (screenArea.Width - childForm.Width) \ 2)
                Dim fallbackY As Integer = screenArea.Top + Math.Max(0, (screenArea.Height - childForm.Height) \ 2)
                childForm.Location = New Point(fallbackX, fallbackY)
                Return
            End If

            Dim scale As Double = GetDpiScale(childForm)
            ' The offset scales with the child's DPI, so 80 logical pixels at scale 1.5 become 120
            ' px. This also requires the child to be an XtraForm.
            Dim offsetPhysical As Integer = CInt(ChildOffsetLogicalPx * scale)

            Dim baseX As Integer = ownerForm.Left + offsetPhysical
            Dim baseY As Integer = ownerForm.Top + offsetPhysical

            Dim workingArea As Rectangle = Screen.FromControl(ownerForm).WorkingArea
            ' Min is applied first and Max last, so a child wider or taller than the owner's
            ' working area ends up aligned to its left or top edge.
            Dim clampedX As Integer = Math.Max(workingArea.Left, Math.Min(baseX, workingArea.Right - childForm.Width))
            Dim clampedY As Integer = Math.Max(workingArea.Top, Math.Min(baseY, workingArea.Bottom - childForm.Height))

            childForm.Location = New Point(clampedX, clampedY)
        End Sub
    End Class
End Namespace
