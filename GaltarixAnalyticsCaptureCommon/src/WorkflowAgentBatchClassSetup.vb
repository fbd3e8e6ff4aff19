' Handles administration events for a batch class. Renames are only recorded when they happen and
' are applied to the active batch class at the next save. A menu entry opens the field
' configuration dialog. On publish, the batch class structure is collected into a Publish2100
' record, and a new GUID is stored in the batch class so that runtime sessions can carry it;
' failures become publish messages instead of exceptions.
Imports System.Collections.Generic
Imports Galtarix.Analytics.Capture.Common.Ixbedor.EventListener
Imports Galtarix.Analytics.Capture.Common.CaptureInterface

Public Class WorkflowAgentBatchClassSetup
  ''' <summary>
  ''' Reset to False on a context change and flipped on every publish-errors request, so data is
  ''' sent only on the second, fourth and later even-numbered requests after a reset.
  ''' </summary>
  Private _publishErrorsGet As Boolean
  Private ReadOnly _adminApp As IAdminApp
  'This is a collection of Batch class's which are in the process of being renamed.  The Item in the collection is the new name of the Batchclass.
  Private batchClassNameMap As New Dictionary(Of String, String)
  ''' <summary>
  ''' Cleared at each publish, so only the active batch class's field type names are sent.
  ''' </summary>
  Private lstFieldTypeNames As New List(Of String)

  Public Sub New(adminApp As CaptureInterface.IAdminApp)
    _adminApp = adminApp
  End Sub

  ''' <summary>
  ''' Moves the value stored under the old key to the new key by reading it, clearing the old key
  ''' and writing the new one; if a step throws, the remaining steps are skipped and nothing is
  ''' reported.
  ''' </summary>
  Private Sub RenameBatchField(ByVal batchClass As IAdminBatchClass, ByVal oldName As String, ByVal newName As String)
    Dim oldSelectStmt As String = AdminBatchField.GetCssKey(oldName, AdminIndexField.SELECT_KEY)
    Dim newSelectStmt As String = AdminBatchField.GetCssKey(newName, AdminIndexField.SELECT_KEY)

    Try
      Dim sql As String = batchClass(oldSelectStmt)
      batchClass(oldSelectStmt) = Nothing
      batchClass(newSelectStmt) = sql
    Catch e As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Skips empty names and names already present, so fields of types "Date", "Date" and "Text" add
  ''' just "Date" and "Text", in first-seen order.
  ''' </summary>
  Private Sub AddNewFieldTypeName(ByRef lstFieldTypeNames As IList(Of String), ByVal fieldTypeName As String)
    If Not String.IsNullOrEmpty(fieldTypeName) And Not lstFieldTypeNames.Contains(fieldTypeName) Then
      lstFieldTypeNames.Add(fieldTypeName)
    End If
  End Sub

  Public Function ActionEvent(ByVal actionNumber As Integer, ByRef argument As Object, ByRef cancel As Integer) As Integer
    Dim newName As String, oldName As String

    Select Case actionNumber
      Case KfxOcxEvent.KfxOcxEventBatchClassRename
        '
        ' The BatchClass is being renamed.  Keep track of this for when we will get the OnSave
        '
        ' Add a batchclass new name to the collection.  The RenameBatchClass contains
        ' both the old name and the new name
        '
        oldName = argument.OldName
        newName = argument.NewName
        ' Dictionary.Add throws if the same old name is renamed again before a save.
        batchClassNameMap.Add(oldName, newName)
      Case KfxOcxEvent.KfxOcxEventSave
        '
        ' Save the batch class, if the any Batchclass were renamed.  The old name and corresponding new name 
        ' which were saved in the batchClassNameMap, 
        ' will be needed in the rename subroutine
        '
        For Each oldName In batchClassNameMap.Keys
          newName = batchClassNameMap(oldName)
          RenameBatchField(_adminApp.ActiveBatchClass, oldName, newName)
        Next oldName
        ' Cleared after the loop so the same renames are not applied again at a later save;
        ' clearing inside the loop would break the enumeration.
        batchClassNameMap.Clear()
    End Select

    ' Handled in a second Select, so a rename or save event is also compared against these cases.
    Select Case CType(actionNumber, KfxOcxEvent)
      Case KfxOcxEvent.KfxOcxEventMenuClicked
        ' Only a string argument is compared, so other argument types are ignored.
        If TypeOf argument Is String Then
          Dim menuText As String = Convert.ToString(argument)
          If menuText = "Configure Galtarix Analytics for Capture" Then
            Dim configForm As New ConfigFields(_adminApp.ActiveBatchClass)
            configForm.ShowDialog()
          End If
        End If

      Case KfxOcxEvent.KfxOcxEventContextChanged
        _publishErrorsGet = False
      Case KfxOcxEvent.KfxOcxEventPublishErrorsGet
        If _publishErrorsGet Then
          ' Read fresh from the configuration source at each publish, so a URL changed in the
          ' dialog takes effect at once.
          Dim config As GaltarixAnalyticsForCaptureConfig = GaltarixAnalyticsForCaptureConfig.Read()

          Dim urlMissing As Boolean = False
          If String.IsNullOrEmpty(config.Url) Then
            argument = AdminUtility.AddPublishMessage(argument, "Analytics URL must be set.")
            urlMissing = True
          End If

          If Not urlMissing Then
            Dim sender As EventSender = New EventSender(config, config.DebugLogging)
            Try
              Dim publish As Publish2100 = New Publish2100()
              ' Emptied before collecting so that names from an earlier publish of another batch
              ' class are not sent.
              lstFieldTypeNames.Clear()
              publish.Guid = Guid.NewGuid()
              publish.BatchClass = _adminApp.ActiveBatchClass.Name
              publish.WFAOnBatchDelete = _adminApp.ActiveBatchClass.IsInvokeWFAOnBatchDelete("Galtarix.Analytics.Capture.WorkflowAgent")
              Dim lastClassIndex As Integer = _adminApp.ActiveBatchClass.DocumentClasses.Count - 1
              ' The upper bound is the count minus one, so the array holds exactly one slot per
              ' class; a count of zero gives New ...(-1) {}, an empty array.
              Dim classes As Ixbedor.EventListener.DocumentClass() = New Ixbedor.EventListener.DocumentClass(lastClassIndex) {}
              Dim i As Integer = 0

              For Each documentClass As IAdminDocumentClass In _adminApp.ActiveBatchClass.DocumentClasses
                Dim item As Ixbedor.EventListener.DocumentClass = New Ixbedor.EventListener.DocumentClass()
                item.Class = documentClass.Name
                Dim lastFieldIndex As Integer = documentClass.IndexFields.Count - 1
                Dim itemFields As String() = New String(lastFieldIndex) {}
                Dim j As Integer = 0

                For Each field As IAdminField In documentClass.IndexFields
                  itemFields(j) = field.Name
                  ' Type names are gathered from index fields, then folder fields, then batch
                  ' fields, so the sent list follows that order.
                  AddNewFieldTypeName(lstFieldTypeNames, field.FieldTypeName)
                  j += 1
                Next field

                item.Fields = itemFields
                classes(i) = item
                i += 1
              Next documentClass

              publish.Classes = classes
              Dim queueList As String() = New String(_adminApp.ActiveBatchClass.Queues.Count - 1) {}
              i = 0

              For Each queueName As String In _adminApp.ActiveBatchClass.Queues
                queueList(i) = queueName
                i += 1
              Next queueName

              publish.Queues = queueList
              ' Written before OnPublish is called, so the stored GUID stays in place even if the
              ' send then throws.
              _adminApp.ActiveBatchClass("Galtarix.Analytics.Capture.BatchClassGUID") = publish.Guid.ToString.ToUpper
              Dim folderClassList As String() = New String(_adminApp.ActiveBatchClass.FolderClasses.Count - 1) {}
              i = 0

              For Each FolderClass As IAdminFolderClass In _adminApp.ActiveBatchClass.FolderClasses
                For Each field As IAdminField In FolderClass.FolderFields
                  AddNewFieldTypeName(lstFieldTypeNames, field.FieldTypeName)
                Next field

                folderClassList(i) = FolderClass.Name
                i += 1
              Next

              publish.FolderClassName = folderClassList
              For Each batchField As IAdminField In _adminApp.ActiveBatchClass.BatchFields
                AddNewFieldTypeName(lstFieldTypeNames, batchField.FieldTypeName)
              Next

              publish.FieldTypeName = lstFieldTypeNames.ToArray()
              Dim usersList As String() = New String(_adminApp.ActiveBatchClass.AssignedUsers.Count - 1) {}
              i = 0

              For Each batchClassUser As String In _adminApp.ActiveBatchClass.AssignedUsers
                usersList(i) = batchClassUser
                i += 1
              Next batchClassUser

              publish.AssignedUsers = usersList
              Dim groupsList As String() = New String(_adminApp.ActiveBatchClass.AssignedGroups.Count - 1) {}
              i = 0

              For Each batchClassGroup As String In _adminApp.ActiveBatchClass.AssignedGroups
                groupsList(i) = batchClassGroup
                i += 1
              Next batchClassGroup

              publish.AssignedGroups = groupsList
              ' Any exception from building or sending lands in the catch below, which adds a
              ' publish message and writes a log entry using the configured retry and size limits.
              sender.OnPublish(publish)
            Catch ex As Exception
              argument = AdminUtility.AddPublishMessage(argument, "Can't send publish data to Analytics.")
              Logger.Log("Can't send publish data to Analytics: " & ex.ToString(), config.MaxRetriesFileContention, config.RetrySecondsFileSystem, config.MaxLogFileSizeMB)
            End Try
          End If
        End If

        ' Flipped after the publish branch on every request, whether or not data was sent.
        _publishErrorsGet = Not _publishErrorsGet
    End Select

    ' Always returns zero; results are reported only through the ByRef argument.
    Return 0
  End Function
End Class
