<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs test bodies on one long-lived UI thread, so the programs' default form instances (which
''' My.Forms keeps per thread) are the same from one call to the next, and answers the modal
''' dialogs (MsgBox, InputBox, PrintDialog) that the code under test opens.
''' </summary>
Public Module Ui
    Private ReadOnly work As New BlockingCollection(Of Action)
    Private uiThread As Thread
    ''' <summary>Texts of the dialogs answered so far (caption | message).</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>Answers for the next dialogs, in order: a DialogResult, or a String for an input box.
    ''' With none queued a dialog gets OK (or Yes).</summary>
    Public ReadOnly Answers As New Queue(Of Object)
    Private WithEvents watcher As System.Windows.Forms.Timer

    Public Sub Run(body As Action)
        If uiThread Is Nothing Then
            uiThread = New Thread(AddressOf Loop_Work)
            uiThread.IsBackground = True
            uiThread.SetApartmentState(ApartmentState.STA)
            uiThread.Start()
            AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf Stop_Ui
            AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf Stop_Ui
        End If
        Dim failure As Exception = Nothing
        Dim finished As New ManualResetEventSlim(False)
        work.Add(Sub()
                     Try
                         body()
                     Catch ex As Exception
                         failure = ex
                     Finally
                         finished.Set()
                     End Try
                 End Sub)
        finished.Wait()
        If failure IsNot Nothing Then Throw New Exception("UI thread: " & failure.Message, failure)
    End Sub

    ''' <summary>At the end of the run the forms are closed on the UI thread and the thread ends,
    ''' so nothing of Windows Forms is left running while the runtime shuts down.</summary>
    Private Sub Stop_Ui(sender As Object, e As EventArgs)
        If work.IsAddingCompleted Then Return
        work.Add(Sub()
                     watcher.Stop()
                     For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                         f.Dispose()
                     Next
                 End Sub)
        work.CompleteAdding()
        uiThread.Join(5000)
    End Sub

    Private Sub Loop_Work()
        watcher = New System.Windows.Forms.Timer With {.Interval = 100}
        watcher.Start()
        For Each item In work.GetConsumingEnumerable()
            item()
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>Calls a form's method by name, private ones too (event handlers take Nothing, EventArgs.Empty).</summary>
    Public Function CallOn(target As Object, name As String, ParamArray args() As Object) As Object
        Dim m = target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
        If m Is Nothing Then Throw New MissingMethodException(target.GetType().Name, name)
        If args.Length = 0 AndAlso m.GetParameters().Length = 2 Then args = {Nothing, EventArgs.Empty}
        Try
            Return m.Invoke(target, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>Reads a field of a form by name, private ones too.</summary>
    Public Function FieldOf(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(target)
    End Function

    Private Sub watcher_Tick(sender As Object, e As EventArgs) Handles watcher.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Modal Then Continue For
            ' a preview makes its pages when painted, which a busy X server may not have asked for yet,
            ' and a paint after its last closing may have left that showing's pages: they are made here
            Dim preview = TryCast(f, PrintPreviewDialog)?.PrintPreviewControl
            If preview IsNot Nothing Then
                preview.InvalidatePreview()
                preview.DrawToBitmap(New Bitmap(preview.Width, preview.Height), preview.ClientRectangle)
            End If
            Dim text = f.Text
            Dim msgField = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
            If msgField IsNot Nothing Then text &= " | " & CStr(msgField.GetValue(f))
            Dim answer As Object = If(Answers.Count > 0, Answers.Dequeue(), Nothing)
            Dim box = FindTextBox(f)
            If TypeOf answer Is String AndAlso box IsNot Nothing Then box.Text = CStr(answer)
            If box IsNot Nothing Then text &= " | " & box.Text
            Messages.Add(text)
            Dim result As DialogResult = If(TypeOf answer Is DialogResult, CType(answer, DialogResult), DialogResult.OK)
            Dim buttons = f.GetType().GetField("msgbox_buttons", BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim yes_no = If(buttons Is Nothing, HasButton(f, DialogResult.Yes) AndAlso Not HasButton(f, DialogResult.OK),
                            CType(buttons.GetValue(f), MessageBoxButtons) = MessageBoxButtons.YesNo OrElse CType(buttons.GetValue(f), MessageBoxButtons) = MessageBoxButtons.YesNoCancel)
            If result = DialogResult.OK AndAlso yes_no Then result = DialogResult.Yes
            f.DialogResult = result
        Next
    End Sub

    Private Function FindTextBox(c As Control) As TextBox
        For Each child As Control In c.Controls
            If TypeOf child Is TextBox Then Return CType(child, TextBox)
            Dim inner = FindTextBox(child)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Private Function HasButton(c As Control, r As DialogResult) As Boolean
        For Each child As Control In c.Controls
            If TypeOf child Is Button AndAlso CType(child, Button).DialogResult = r Then Return True
            If HasButton(child, r) Then Return True
        Next
        Return False
    End Function
End Module
