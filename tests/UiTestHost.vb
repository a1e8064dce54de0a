Imports System.IO
Imports System.Reflection
Imports System.Threading

' Forms share one message loop per thread and the window state is one file: no parallel tests.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test body on its own UI thread with a Windows Forms synchronization context, the local
''' application data folder pointed at a temporary folder, and message boxes answered as told.
''' </summary>
Public NotInheritable Class UiTestHost
    Private Sub New()
    End Sub

    ''' <summary>Texts of the message boxes answered so far, as "caption|text".</summary>
    Public Shared ReadOnly MessageBoxTexts As New List(Of String)()

    ''' <summary>The answer given to the next message boxes.</summary>
    Public Shared MessageBoxAnswer As DialogResult = DialogResult.OK

    Public Shared Sub Run(body As Action(Of String))
        WebImagePrivacyOptimizer.Services.MonoNativeLibraryLoader.PreloadMagickNative()
        Dim failure As Exception = Nothing
        Dim workFolder As String = Path.Combine(Path.GetTempPath(), "wipo-ui-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(workFolder)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(workFolder, "appdata"))
        MessageBoxTexts.Clear()
        MessageBoxAnswer = DialogResult.OK
        Dim uiThread As New Thread(
            Sub()
                SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                Using boxWatcher As New Windows.Forms.Timer With {.Interval = 50}
                    AddHandler boxWatcher.Tick, AddressOf AnswerOpenMessageBoxes
                    boxWatcher.Start()
                    Try
                        body(workFolder)
                    Catch ex As Exception
                        failure = ex
                    Finally
                        For Each openForm In Application.OpenForms.Cast(Of Form)().ToList()
                            openForm.Dispose()
                        Next
                    End Try
                End Using
            End Sub)
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.Start()
        uiThread.Join()
        Try
            Directory.Delete(workFolder, True)
        Catch
        End Try
        If failure IsNot Nothing Then
            Throw New Exception(failure.Message, failure)
        End If
    End Sub

    Private Shared Sub AnswerOpenMessageBoxes(sender As Object, e As EventArgs)
        For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
            ' The message text is drawn, not held by a child control; it is the form's other string field.
            Dim bodyText = box.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic) _
                .Where(Function(f) f.FieldType Is GetType(String)) _
                .Select(Function(f) CStr(f.GetValue(box))) _
                .FirstOrDefault(Function(s) s IsNot Nothing AndAlso s <> box.Text)
            MessageBoxTexts.Add(box.Text & "|" & bodyText)
            box.DialogResult = MessageBoxAnswer
        Next
    End Sub

    ''' <summary>Processes window messages until the condition holds; fails after the timeout.</summary>
    Public Shared Sub PumpUntil(condition As Func(Of Boolean), Optional timeoutSeconds As Integer = 60)
        Dim deadline = DateTime.UtcNow.AddSeconds(timeoutSeconds)
        Do Until condition()
            If DateTime.UtcNow > deadline Then Throw New TimeoutException("The form did not reach the expected state in time.")
            Application.DoEvents()
            Thread.Sleep(10)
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

    ''' <summary>The menu, toolbar, status bar or context menu items showing a caption.</summary>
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

    Public Shared Iterator Function AllControls(root As Control) As IEnumerable(Of Control)
        Yield root
        For Each child As Control In root.Controls
            For Each descendant In AllControls(child)
                Yield descendant
            Next
        Next
    End Function

    ''' <summary>Raises a file drop on a control, as Explorer does.</summary>
    Public Shared Sub DropFiles(target As Control, ParamArray paths As String())
        Dim data As New DataObject(DataFormats.FileDrop, paths)
        Dim args As New DragEventArgs(data, 0, 10, 10, DragDropEffects.Copy, DragDropEffects.Copy)
        Dim raise = GetType(Control).GetMethod("OnDragDrop", BindingFlags.Instance Or BindingFlags.NonPublic)
        raise.Invoke(target, New Object() {args})
    End Sub
End Class
