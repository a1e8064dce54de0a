' Implements a modal dialog for editing image optimization options. The constructor loads a
' working options object into the checkboxes, the output-destination radio group and the folder
' button edit, then enables or disables dependent controls. Change handlers keep those enabled
' states in step. The OK handler checks that a custom folder is given when one is required, writes
' the control values back into the working object and closes. Callers read the edited values from
' ResultOptions.
Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports WebImagePrivacyOptimizer.Models
Imports WebImagePrivacyOptimizer.Services

Public Class SettingsDialog
    Inherits XtraForm

    Private ReadOnly _options As OptimizeOptions

    Public Sub New()
        Me.New(New OptimizeOptions())
    End Sub

    Public Sub New(currentOptions As OptimizeOptions)
        InitializeComponent()
        AppIconHelper.ApplyFormIcon(Me)
        ' A null argument falls back to a fresh default options object, so the dialog always has
        ' an object to read and write.
        _options = If(currentOptions Is Nothing, New OptimizeOptions(), currentOptions.Clone())
        LoadOptionsToControls()
        SyncControlStates()
    End Sub

    Private Sub SettingsDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FormLocationHelper.ApplyChildFormLocation(Me, Owner)
    End Sub

    Public ReadOnly Property ResultOptions As OptimizeOptions
        Get
            Return _options
        End Get
    End Property

    Private Sub LoadOptionsToControls()
        chkDoNotEnlarge.Checked = _options.DoNotEnlarge
        chkStripMetadata.Checked = _options.StripMetadata
        chkPreserveColorProfile.Checked = _options.PreserveColorProfile
        ' Index 0 means the optimized subfolder next to the source, and 1 means a custom folder;
        ' SyncControlStates, the reset handler and the OK handler all rely on this mapping.
        rgOutputDestination.SelectedIndex = If(_options.UseSourceOptimizedSubfolder, 0, 1)
        btnEditOutputFolder.Text = If(_options.CustomOutputDirectory, String.Empty)
    End Sub

    Private Sub SyncControlStates()
        ' The color-profile choice is only editable while metadata stripping is checked.
        chkPreserveColorProfile.Enabled = chkStripMetadata.Checked
        Dim useCustomFolder As Boolean = rgOutputDestination.SelectedIndex = 1
        btnEditOutputFolder.Enabled = useCustomFolder
    End Sub

    Private Sub chkStripMetadata_CheckedChanged(sender As Object, e As EventArgs) Handles chkStripMetadata.CheckedChanged
        SyncControlStates()
    End Sub

    Private Sub rgOutputDestination_SelectedIndexChanged(sender As Object, e As EventArgs) Handles rgOutputDestination.SelectedIndexChanged
        SyncControlStates()
    End Sub

    Private Sub btnEditOutputFolder_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles btnEditOutputFolder.ButtonClick
        SelectCustomOutputFolder()
    End Sub

    ''' <summary>
    ''' Clicking the text area opens the picker only when the field is enabled and empty; the
    ''' embedded button opens it every time.
    ''' </summary>
    Private Sub btnEditOutputFolder_Click(sender As Object, e As EventArgs) Handles btnEditOutputFolder.Click
        If btnEditOutputFolder.Enabled AndAlso String.IsNullOrWhiteSpace(btnEditOutputFolder.Text) Then
            SelectCustomOutputFolder()
        End If
    End Sub

    Private Sub SelectCustomOutputFolder()
        Using dialog As New FolderBrowserDialog()
            dialog.Description = "軽量化した画像の保存先フォルダを選択してください"
            dialog.ShowNewFolderButton = True
            ' The picker starts at the current path only if that folder exists.
            If Directory.Exists(btnEditOutputFolder.Text) Then
                dialog.SelectedPath = btnEditOutputFolder.Text
            End If
            ' If the picker is cancelled or returns a blank path, the existing text is kept.
            If dialog.ShowDialog(Me) = DialogResult.OK AndAlso Not String.IsNullOrWhiteSpace(dialog.SelectedPath) Then
                btnEditOutputFolder.Text = dialog.SelectedPath
            End If
        End Using
    End Sub

    Private Sub btnResetDefaults_Click(sender As Object, e As EventArgs) Handles btnResetDefaults.Click
        chkDoNotEnlarge.Checked = True
        chkStripMetadata.Checked = True
        chkPreserveColorProfile.Checked = True
        rgOutputDestination.SelectedIndex = 0
        btnEditOutputFolder.Text = String.Empty
        ' Called explicitly because setting a control to the value it already has raises no change
        ' event.
        SyncControlStates()
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim useSourceSubfolder As Boolean = rgOutputDestination.SelectedIndex = 0
        Dim customFolder As String = btnEditOutputFolder.Text.Trim()

        ' If a custom folder is required but blank, a warning is shown and then the picker opens.
        ' The dialog stays open so the user can press OK again.
        If Not useSourceSubfolder AndAlso String.IsNullOrWhiteSpace(customFolder) Then
            XtraMessageBox.Show(
                Me,
                "「指定したフォルダへ保存」が選択されています。保存先フォルダを指定してください。",
                "保存先フォルダ未指定",
                MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation)
            SelectCustomOutputFolder()
            Return
        End If

        _options.DoNotEnlarge = chkDoNotEnlarge.Checked
        _options.StripMetadata = chkStripMetadata.Checked
        _options.PreserveColorProfile = chkPreserveColorProfile.Checked
        _options.UseSourceOptimizedSubfolder = useSourceSubfolder
        ' The trimmed folder is saved even when the source subfolder option is selected.
        _options.CustomOutputDirectory = customFolder

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
