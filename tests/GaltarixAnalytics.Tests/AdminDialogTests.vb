Imports System.Reflection
Imports System.Windows.Forms
Imports CaptureHost
Imports Galtarix.Analytics.Capture.Common
Imports Galtarix.Analytics.Capture.Common.CaptureInterface
Imports Galtarix.Analytics.Capture10_1.WorkflowAgent

''' <summary>
''' The setup dialogs opened through the agent's setup class as the administration host opens them,
''' and driven by clicks and typing while they run.
''' </summary>
Public Class AdminDialogTests

    ''' <summary>
    ''' Each step waits for its form to be the newest one open, then acts on it. As in the host, the
    ''' dialogs' thread drops the Windows Forms synchronization context: Mono's WCF client, called
    ''' under it, now and then waits out its whole timeout.
    ''' </summary>
    Private Shared Sub Drive(show As Action, ParamArray steps As (Form As String, Act As Action(Of Form))())
        ' Index moves on before Act runs, so if Act pumps messages, a tick that arrives meanwhile
        ' cannot match and run the same step again.
        Dim index = 0
        ' A Windows Forms timer ticks on this thread inside whatever message loop is running. It
        ' is started before show(), so its ticks come from the modal dialog's own loop while
        ' show() blocks, polling every 100 ms.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       ' show() creates its first form before any tick, while
                                       ' AutoInstall is still on, so the first tick must remove
                                       ' the context that form installed. Later ticks repeat this.
                                       WindowsFormsSynchronizationContext.AutoInstall = False
                                       Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
                                       Dim forms = Application.OpenForms
                                       ' Only the newest open form is compared, by type name.
                                       ' Until it matches the current step, ticks do nothing, so a
                                       ' step never acts on a form that is behind another one.
                                       If index < steps.Length AndAlso forms.Count > 0 AndAlso forms(forms.Count - 1).GetType().Name = steps(index).Form Then
                                           index += 1
                                           steps(index - 1).Act(forms(forms.Count - 1))
                                       End If
                                   End Sub
            timer.Start()
            show()
        End Using
        ' show() returns once its dialog closes. A step whose form never became newest before then
        ' leaves index short, and the test fails here.
        Assert.Equal(steps.Length, index)
    End Sub

    Private Shared Function Find(Of T As Control)(form As Form, name As String) As T
        ' The search takes in nested children. Single throws if no control, or more than one, has
        ' the name.
        Return DirectCast(form.Controls.Find(name, True).Single(), T)
    End Function

    Private Shared Sub Click(form As Form, button As String)
        ' BeginInvoke queues the click to run after the tick handler returns. A modal form the
        ' click opens, such as the message box, then runs its loop outside this tick, so later
        ' ticks can drive it.
        form.BeginInvoke(New Action(AddressOf Find(Of Button)(form, button).PerformClick))
    End Sub

    Private Shared Function NewSetup(document As XmlDocument) As EventSenderWorkflowAgentSetup
        Dim setup As New EventSenderWorkflowAgentSetup()
        ' The setup reads the Setup node of the document it is given, so edits it saves land in
        ' that same document.
        setup.Initialize(New AdminApplication(document.SelectSingleNode("/CaptureData/Setup"), "Invoices"))
        Return setup
    End Function

    <Fact>
    Public Sub ConfigureUrl_TestsTheLoginThenSavesUrlCredentialsAndSecureFields()
        Dim port = FreePort()
        Dim refusal As String = Nothing
        ' The URL starts out elsewhere, so the URL asserted at the end can only have come from the
        ' dialog.
        WriteConfig("http://elsewhere/")
        ' Nothing else in this test sets AccountNumber, so the secure field names asserted at the
        ' end come from this listener.
        Using listener = EventListener.Listener.Start(port, "analyst", "s3cret", {"AccountNumber"}, Path.Combine(ServerPath, "received-" & port))
            Drive(Sub() NewSetup(LoadSample()).ActionEvent(KfxOcxEvent.KfxOcxEventMenuClicked, "URL", 0),
                  ("ConfigureUrl", Sub(form)
                                       Find(Of TextBox)(form, "textBoxUrl").Text = "http://127.0.0.1:" & port & "/"
                                       Find(Of TextBox)(form, "textBoxUsername").Text = "analyst"
                                       ' The wrong password makes the Test button get the
                                       ' listener's refusal, which opens a message box. That
                                       ' message box is the next step.
                                       Find(Of TextBox)(form, "textBoxPassword").Text = "wrong"
                                       Click(form, "buttonTest")
                                   End Sub),
                  ("MessageBoxForm", Sub(form)
                                         ' The message box form's text is only reachable through
                                         ' its private field msgbox_text, read here by reflection.
                                         refusal = CStr(form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form))
                                         ' Closing the message box makes ConfigureUrl the newest
                                         ' form again, so the third step can match it.
                                         form.Close()
                                     End Sub),
                  ("ConfigureUrl", Sub(form)
                                       Find(Of TextBox)(form, "textBoxPassword").Text = "s3cret"
                                       ' OK saves the settings and closes the dialog, which ends
                                       ' show() and lets Drive return.
                                       Click(form, "buttonOK")
                                   End Sub))
        End Using

        ' The dialog shows the listener's Check text unchanged: it is the exact string the
        ' listener returns for a bad login.
        Assert.Equal("The login 'analyst' is refused.", refusal)
        ' Read loads the settings from disk, so these asserts prove that OK wrote the file.
        Dim config = GaltarixAnalyticsForCaptureConfig.Read()
        Assert.Equal("http://127.0.0.1:" & port & "/", config.Url)
        Assert.Equal("analyst", config.Username)
        Assert.Equal("s3cret", config.Password)
        Assert.Equal({"AccountNumber"}, config.SecureFieldNames)
    End Sub

    <Fact>
    Public Sub ConfigFields_ClearedFieldIsLeftOutOfTheNextStep()
        ' Nothing listens on port 9, so the step keeps its session in the batch, where
        ' PendingSessions reads it.
        WriteConfig("http://127.0.0.1:9/")
        ' The same document goes to the dialog and to NewStep, so the step sees the field
        ' selection the dialog saved into it.
        Dim document = LoadSample()
        Drive(Sub() NewSetup(document).ActionEvent(KfxOcxEvent.KfxOcxEventMenuClicked, "Configure Galtarix Analytics for Capture", 0),
              ("ConfigFields", Sub(form)
                                   Dim tree = Find(Of TreeView)(form, "BatchClassTreeView")
                                   tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Invoice")
                                   ' Row 1 is Total, the second field of the Invoice class.
                                   ' Published fields run InvoiceNumber, Total, AccountNumber,
                                   ' Comment, Item, Amount, and the expected list below is the
                                   ' same order without Total and Comment.
                                   Find(Of DataGridView)(form, "FieldDataGridView").Rows(1).Selected = True
                                   ' Called directly, unlike Click, so the clear happens within
                                   ' this step, before OK is queued.
                                   Find(Of Button)(form, "ClearBtn").PerformClick()
                                   Click(form, "Ok")
                               End Sub))

        Dim data = NewStep(document, "Batch 1", "scan.exe", "index.exe", "Ready")
        RunStep(data)
        ' Item and Amount appear twice, once per table row. Comment is absent because it is
        ' unselected in the setup.
        Assert.Equal({"InvoiceNumber", "AccountNumber", "Item", "Amount", "Item", "Amount"}, PendingSessions(data).Single().Documents(0).Fields.Select(Function(f) f.FieldName))
    End Sub
End Class
