Imports System.Collections.Concurrent
Imports System.IO
Imports System.Reflection
Imports System.Threading

' Forms share one message loop per thread and the window state is one file: no parallel tests.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test body on its own UI thread with a Windows Forms synchronization context, the local
''' application data folder pointed at a temporary folder, and the dialogs that open answered as
''' the test tells.
''' </summary>
Public NotInheritable Class UiTestHost
    Private Sub New()
    End Sub

    ''' <summary>Texts of the message boxes answered so far, as "caption|text".</summary>
    Public Shared ReadOnly MessageBoxTexts As New List(Of String)()

    ''' <summary>The answer given to the next message boxes.</summary>
    Public Shared MessageBoxAnswer As DialogResult = DialogResult.OK

    ''' <summary>What to type into the next file or folder dialogs, one entry a dialog step.</summary>
    Public Shared ReadOnly FileDialogAnswers As New Queue(Of String)()

    ''' <summary>What to do with the next of the program's own dialogs (SettingsDialog, AboutForm).</summary>
    Public Shared ReadOnly DialogActions As New Queue(Of Action(Of Form))()

    ''' <summary>
    ''' Mono's WindowsFormsSynchronizationContext posts through one control made on the first thread
    ''' that uses it, so every test's forms live on this one thread.
    ''' </summary>
    Private Shared ReadOnly TestHome As String = Path.Combine(Path.GetTempPath(), "wipo-ui-home")

    Private Shared ReadOnly UiWork As BlockingCollection(Of Action) = StartUiThread()

    Private Shared Function StartUiThread() As BlockingCollection(Of Action)
        ' Mono's file dialog keeps its last folder under HOME; the tests' dialogs keep theirs apart.
        Environment.SetEnvironmentVariable("HOME", TestHome)
        Dim work As New BlockingCollection(Of Action)()
        Dim uiThread As New Thread(
            Sub()
                SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                For Each item In work.GetConsumingEnumerable()
                    item()
                Next
            End Sub)
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        Return work
    End Function

    Public Shared Sub Run(body As Action(Of String))
        ' A fresh file dialog starts in the working folder, where it has no thumbnails to make.
        Dim monoConfig = Path.Combine(TestHome, ".mono")
        If Directory.Exists(monoConfig) Then Directory.Delete(monoConfig, True)
        WebImagePrivacyOptimizer.Services.MonoNativeLibraryLoader.PreloadMagickNative()
        Dim failure As Exception = Nothing
        Dim workFolder As String = Path.Combine(Path.GetTempPath(), "wipo-ui-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(workFolder)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(workFolder, "appdata"))
        MessageBoxTexts.Clear()
        MessageBoxAnswer = DialogResult.OK
        FileDialogAnswers.Clear()
        DialogActions.Clear()
        Dim finished As New ManualResetEventSlim(False)
        UiWork.Add(
            Sub()
                Using dialogWatcher As New Windows.Forms.Timer With {.Interval = 50}
                    AddHandler dialogWatcher.Tick, AddressOf AnswerOpenDialogs
                    dialogWatcher.Start()
                    Try
                        body(workFolder)
                        ' As under the program's own loop, Progress and Await must post back to this thread.
                        Assert.IsType(Of WindowsFormsSynchronizationContext)(SynchronizationContext.Current)
                    Catch ex As Exception
                        failure = ex
                    Finally
                        For Each openForm In Application.OpenForms.Cast(Of Form)().ToList()
                            openForm.Dispose()
                        Next
                        finished.Set()
                    End Try
                End Using
            End Sub)
        If Not finished.Wait(TimeSpan.FromMinutes(2)) Then failure = New TimeoutException("The test's window was still open after two minutes.")
        Try
            Directory.Delete(workFolder, True)
        Catch
        End Try
        If failure IsNot Nothing Then
            Throw New Exception(failure.Message, failure)
        End If
    End Sub

    Private Shared _fileDialogSeen As Form
    Private Shared _fileDialogSeenAt As DateTime

    Private Shared Sub AnswerOpenDialogs(sender As Object, e As EventArgs)
        For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
            If dialog.GetType().Name = "MessageBoxForm" Then
                ' The message text is drawn, not held by a child control; it is the form's other
                ' string field.
                Dim bodyText = dialog.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic) _
                    .Where(Function(f) f.FieldType Is GetType(String)) _
                    .Select(Function(f) CStr(f.GetValue(dialog))) _
                    .FirstOrDefault(Function(s) s IsNot Nothing AndAlso s <> dialog.Text)
                MessageBoxTexts.Add(dialog.Text & "|" & bodyText)
                dialog.DialogResult = MessageBoxAnswer
            ElseIf dialog.GetType().Name = "DialogForm" AndAlso FileDialogAnswers.Count > 0 Then
                ' Mono's file view makes thumbnails on a thread that holds a lock while it invokes
                ' the UI thread; closing the dialog before it is done deadlocks, so answer later.
                If dialog IsNot _fileDialogSeen Then
                    _fileDialogSeen = dialog
                    _fileDialogSeenAt = DateTime.UtcNow
                ElseIf DateTime.UtcNow - _fileDialogSeenAt > TimeSpan.FromSeconds(1) Then
                    AnswerFileDialog(dialog, FileDialogAnswers.Dequeue())
                End If
            ElseIf (TypeOf dialog Is SettingsDialog OrElse TypeOf dialog Is AboutForm) AndAlso DialogActions.Count > 0 Then
                DialogActions.Dequeue()(dialog)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mono's file dialog: the text (full paths, each in quotes) goes into "File name:" and Open is
    ''' pressed. Its folder dialog: the folder becomes the dialog's choice and OK is pressed.
    ''' </summary>
    Private Shared Sub AnswerFileDialog(dialog As Form, answer As String)
        Dim folderTree = dialog.Controls.Cast(Of Control)().FirstOrDefault(Function(c) c.GetType().Name = "FolderBrowserTreeView")
        If folderTree IsNot Nothing Then
            Dim folderDialog = DirectCast(folderTree.GetType().GetField("parentDialog", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(folderTree), FolderBrowserDialog)
            folderDialog.SelectedPath = answer
            dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
        Else
            dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = answer
            dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Pumps the thread's messages until the condition holds; fails after the timeout. (A nested
    ''' Application.Run would leave Mono's thread with a plain SynchronizationContext, and Progress
    ''' and Await would then touch the forms from pool threads.)
    ''' </summary>
    Public Shared Sub PumpUntil(condition As Func(Of Boolean), Optional timeoutSeconds As Integer = 60)
        Dim deadline = DateTime.UtcNow.AddSeconds(timeoutSeconds)
        Do Until condition()
            If DateTime.UtcNow > deadline Then
                Dim main = Application.OpenForms.OfType(Of MainForm)().FirstOrDefault()
                Throw New TimeoutException("The form did not reach the expected state in time. Status: " &
                    If(main Is Nothing, "(no window)", main.bsiStatusMessage.Caption) & " Boxes: " & String.Join(" / ", MessageBoxTexts))
            End If
            Application.DoEvents()
            Thread.Sleep(5)
        Loop
    End Sub

    ''' <summary>Shows the main window and waits until its Load has run.</summary>
    Public Shared Function ShowMainForm() As MainForm
        Dim form As New MainForm()
        form.Show()
        PumpUntil(Function() form.Visible AndAlso form.IsHandleCreated)
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>The menu, toolbar and status bar items showing a caption (the &amp; mnemonic ignored).</summary>
    Public Shared Function FindItems(root As Control, caption As String) As List(Of ToolStripItem)
        Dim found As New List(Of ToolStripItem)()
        For Each strip In AllControls(root).OfType(Of ToolStrip)()
            CollectItems(strip.Items, caption, found)
        Next
        Return found
    End Function

    Public Shared Function FindItem(root As Control, caption As String) As ToolStripItem
        Return FindItems(root, caption).First()
    End Function

    Private Shared Sub CollectItems(items As ToolStripItemCollection, caption As String, found As List(Of ToolStripItem))
        For Each item As ToolStripItem In items
            If item.Text IsNot Nothing AndAlso item.Text.Replace("&", "") = caption.Replace("&", "") Then found.Add(item)
            Dim dropDownItem = TryCast(item, ToolStripDropDownItem)
            If dropDownItem IsNot Nothing Then CollectItems(dropDownItem.DropDownItems, caption, found)
        Next
    End Sub

    ''' <summary>The grid's context menu as the stand-in shows it (a ContextMenuStrip it keeps).</summary>
    Public Shared Function OpenContextMenu(form As MainForm) As ContextMenuStrip
        Dim menu = form.popupGridMenu.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic) _
            .Select(Function(f) TryCast(f.GetValue(form.popupGridMenu), ContextMenuStrip)).First(Function(m) m IsNot Nothing)
        Assert.True(menu.Visible)
        Return menu
    End Function

    Public Shared Function FindButton(root As Control, caption As String) As Button
        Return AllControls(root).OfType(Of Button)().First(Function(b) b.Text = caption)
    End Function

    Public Shared Iterator Function AllControls(root As Control) As IEnumerable(Of Control)
        Yield root
        For Each child As Control In root.Controls
            For Each descendant In AllControls(child)
                Yield descendant
            Next
        Next
    End Function

    ''' <summary>Calls a control's protected On... method, as Windows Forms does for an input event.</summary>
    Public Shared Sub Raise(target As Control, methodName As String, args As EventArgs)
        Dim method = target.GetType().GetMethod(methodName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, New Type() {args.GetType()}, Nothing)
        method.Invoke(target, New Object() {args})
    End Sub

    ''' <summary>Raises a file drop on a control, as Explorer does.</summary>
    Public Shared Sub DropFiles(target As Control, ParamArray paths As String())
        Dim data As New DataObject(DataFormats.FileDrop, paths)
        Raise(target, "OnDragDrop", New DragEventArgs(data, 0, 10, 10, DragDropEffects.Copy, DragDropEffects.Copy))
    End Sub
End Class
