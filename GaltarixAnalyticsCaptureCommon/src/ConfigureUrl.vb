Imports Galtarix.Analytics.Capture.Setup

Public Class ConfigureUrl
    ''' <summary>
    ''' Fills the form from the stored config; any failure shows the full exception text and leaves
    ''' the remaining controls at their designer values.
    ''' </summary>
    Private Sub ConfigureUrlForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim config As GaltarixAnalyticsForCaptureConfig = GaltarixAnalyticsForCaptureConfig.Read()

            ' An empty stored URL leaves the text box's existing value in place instead of
            ' blanking it.
            If Not String.IsNullOrEmpty(config.Url) Then
                Me.textBoxUrl.Text = config.Url
            End If
            Me.textBoxUsername.Text = config.Username
            Me.textBoxPassword.Text = config.Password
            Me.sendBatchToQCOnError.Checked = config.SendBatchToQCOnError
        Catch ex As Exception
            MsgBox(String.Format(My.Resources.UnexpectedError, ex.ToString), MsgBoxStyle.Critical, Me.Text)
        End Try
    End Sub

    Private Function GetConfigFromControls() As GaltarixAnalyticsForCaptureConfig
        ' Starts from the stored config rather than a new object, so settings not on this form,
        ' such as logging, retry and secure field values, keep their saved values; only the four
        ' edited fields are overwritten.
        Dim config As GaltarixAnalyticsForCaptureConfig = GaltarixAnalyticsForCaptureConfig.Read()

        config.Url = Me.textBoxUrl.Text
        config.Username = Me.textBoxUsername.Text
        config.Password = Me.textBoxPassword.Text
        config.SendBatchToQCOnError = Me.sendBatchToQCOnError.Checked
        Return config
    End Function

    Private Sub buttonTest_Click(sender As Object, e As EventArgs) Handles buttonTest.Click
        ' The test uses the unsaved values on the form, so credentials can be checked before OK
        ' writes them.
        Dim config As GaltarixAnalyticsForCaptureConfig = GetConfigFromControls()
        Dim eventSender As New EventSender(config, config.DebugLogging)
        Try
            Cursor.Current = Cursors.WaitCursor
            Try
                ' Test authentication. Throws an exception on failure.
                eventSender.Check()
            Finally
                ' The inner Finally restores the cursor before any error box appears, and the
                ' success message below is reached only when Check returns without throwing.
                Cursor.Current = Cursors.Default
            End Try
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
            Return
        End Try
        MsgBox(My.Resources.CredentialsAreValid, MsgBoxStyle.Information, Me.Text)
    End Sub

    Private Sub PopulateSecureFields(config As GaltarixAnalyticsForCaptureConfig)
        ' The sender is built outside the Try, so a failure in its constructor is not caught here
        ' and reaches the caller.
        Dim sender As New EventSender(config, config.DebugLogging)
        Try
            Cursor.Current = Cursors.WaitCursor
            Try
                Dim secureFields As System.Collections.Generic.IList(Of String)

                sender.Check()
                secureFields = sender.GetSecureFieldsR()
                If config.SecureFieldNames Is Nothing Then
                    config.SecureFieldNames = New SecureFieldNameList(Of String)
                End If
                ' Clearing then adding replaces the stored names with the server's list; if Check
                ' or GetSecureFieldsR throws, the old names stay, while a failure partway through
                ' the loop leaves a partial list.
                config.SecureFieldNames.Clear()
                For Each item As String In secureFields
                    config.SecureFieldNames.Add(item)
                Next
            Catch ex As Exception
                ' Server errors are logged, not shown, so OK still saves and closes; only errors
                ' escaping this handler, such as from logging itself, reach the outer message box.
                Dim msg As String = String.Format(My.Resources.PopulateSecureFieldError, ex.Message)
                Logger.Log(msg, config.MaxRetriesFileContention, config.RetrySecondsFileSystem, config.MaxLogFileSizeMB)
            Finally
                Cursor.Current = Cursors.Default
            End Try
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        End Try
    End Sub

    Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click
        Dim config As GaltarixAnalyticsForCaptureConfig = GetConfigFromControls()
        ' Secure field names are fetched before Write so the saved file includes them; Write runs
        ' whether or not that fetch succeeded.
        PopulateSecureFields(config)
        config.Write()
        Me.Close()
    End Sub

End Class
