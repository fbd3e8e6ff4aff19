' Wraps late-bound admin application objects behind the IAdmin* interfaces. AdminApp creates a
' fresh AdminBatchClass for the active batch class on every read. AdminBatchClass copies the
' application's 1-based collections into Lists on first access and keeps them for its own
' lifetime, so later changes made in the application are not seen through that wrapper.
' AdminDocumentClass does the same for its index fields. Every member call on the wrapped Object
' is resolved at run time, so a missing member only surfaces as an exception when it is actually
' called.
Namespace CaptureInterface
    <CLSCompliant(False)>
    Public Class AdminApp
        Implements IAdminApp

        ''' <summary>
        ''' Every member used on this object is resolved by late binding when the call runs.
        ''' </summary>
        Private ReadOnly _adminApplication As Object

        Public Sub New(adminApplication As Object)
            _adminApplication = adminApplication
        End Sub

        Public ReadOnly Property ActiveBatchClass As IAdminBatchClass Implements IAdminApp.ActiveBatchClass
            Get
                ' A new wrapper is built on each read, so its cached lists start empty; holding on
                ' to the returned object is what keeps them cached.
                Return New AdminBatchClass(_adminApplication.ActiveBatchClass)
            End Get
        End Property

        Public Sub AddMenu(ByVal eventText As String, _
                           ByVal menuText As String, _
                           ByVal menuLocation As String, _
                           Optional ByRef menuBarText As String = "") Implements IAdminApp.AddMenu
            _adminApplication.AddMenu(eventText, menuText, menuLocation, menuBarText)
        End Sub
    End Class

    <CLSCompliant(False)>
    Public Class AdminBatchClass
        Implements IAdminBatchClass

        Private ReadOnly _batchClass As Object
        ''' <summary>
        ''' Each list field stays Nothing until its property is first read, is then filled once, and
        ''' is reused on every later read.
        ''' </summary>
        Private _batchFields As List(Of IAdminField)
        Private _documentClasses As List(Of IAdminDocumentClass)
        Private _folderClasses As List(Of IAdminFolderClass)
        Private _assignedGroups As List(Of String)
        Private _assignedUsers As List(Of String)
        Private _queues As List(Of String)

        Public Sub New(batchClass As Object)
            _batchClass = batchClass
        End Sub

        Public ReadOnly Property Name As String Implements IAdminBatchClass.Name
            Get
                ' The late-bound result is converted to String implicitly.
                Return _batchClass.Name
            End Get
        End Property

        ''' <summary>
        ''' The default property of IAdminBatchClass. Reads and writes go straight to the
        ''' application with no caching.
        ''' </summary>
        Public Property CustomStorageString(ByVal name As String) As String Implements IAdminBatchClass.CustomStorageString
            Get
                Return _batchClass.CustomStorageString(name)
            End Get
            Set(ByVal value As String)
                _batchClass.CustomStorageString(name) = value
            End Set
        End Property

        Public Function IsInvokeWFAOnBatchDelete(ByVal uniqueId As String) As Boolean Implements IAdminBatchClass.IsInvokeWFAOnBatchDelete
            Dim returnValue As Boolean

            Try
                ' CallByName looks the method up by name at run time. Any exception, not only a
                ' missing method, gives False, so a failed call looks the same as a genuine False
                ' answer.
                returnValue = CBool(CallByName(_batchClass, "IsInvokeWFAOnBatchDelete", CallType.Method, New Object() {uniqueId}))
            Catch ex As Exception
                'Not supported on this version of Capture
                returnValue = False
            End Try

            Return returnValue
        End Function

        Public ReadOnly Property BatchFields As List(Of IAdminField) Implements IAdminBatchClass.BatchFields
            Get
                If _batchFields Is Nothing Then
                    _batchFields = New List(Of IAdminField)
                    Dim kcBatchFields = _batchClass.BatchFields
                    ' The application's collections are 1-based, so Count 3 reads Items 1, 2 and
                    ' 3. A Count of 0 skips the loop and caches an empty list.
                    For fieldIndex As Integer = 1 To kcBatchFields.Count
                        Dim kcBatchField = kcBatchFields.Item(fieldIndex)
                        ' Batch field wrappers also receive this batch class instance, whereas
                        ' index field wrappers get only the field.
                        _batchFields.Add(New AdminBatchField(kcBatchField, Me))
                    Next
                End If
                Return _batchFields
            End Get
        End Property

        Public ReadOnly Property DocumentClasses As List(Of IAdminDocumentClass) Implements IAdminBatchClass.DocumentClasses
            Get
                If _documentClasses Is Nothing Then
                    _documentClasses = New List(Of IAdminDocumentClass)
                    Dim kcDocumentClasses = _batchClass.DocumentClasses
                    For docIndex As Integer = 1 To kcDocumentClasses.Count
                        Dim kcDocumentClass = kcDocumentClasses.Item(docIndex)
                        ' Each document class wrapper keeps its own lazily filled index field
                        ' list.
                        Dim newDocumentClass As New AdminDocumentClass(kcDocumentClass)
                        _documentClasses.Add(newDocumentClass)
                    Next
                End If
                Return _documentClasses
            End Get
        End Property

        Public ReadOnly Property FolderClasses As List(Of IAdminFolderClass) Implements IAdminBatchClass.FolderClasses
            Get
                If _folderClasses Is Nothing Then
                    _folderClasses = New List(Of IAdminFolderClass)
                    Dim kcFolderClasses = _batchClass.FolderClasses
                    For folderIndex As Integer = 1 To kcFolderClasses.Count
                        Dim kcFolderClass = kcFolderClasses.Item(folderIndex)
                        Dim newFolderClass As New AdminFolderClass(kcFolderClass)
                        _folderClasses.Add(newFolderClass)
                    Next
                End If
                Return _folderClasses
            End Get
        End Property

        Public ReadOnly Property Queues As List(Of String) Implements IAdminBatchClass.Queues
            Get
                If _queues Is Nothing Then
                    _queues = New List(Of String)
                    ' Only the names of the assigned queues are kept, so callers get strings
                    ' rather than queue objects.
                    Dim kcQueues = _batchClass.AssignedQueues
                    For queueIndex As Integer = 1 To kcQueues.Count
                        Dim kcQueue = kcQueues.Item(queueIndex)
                        _queues.Add(kcQueue.Name)
                    Next
                End If
                Return _queues
            End Get
        End Property

        Public ReadOnly Property AssignedGroups As List(Of String) Implements IAdminBatchClass.AssignedGroups
            Get
                ' Unlike Queues and the other lists, any exception here returns a new empty list
                ' instead of propagating to the caller.
                Try
                    If _assignedGroups Is Nothing Then
                        _assignedGroups = New List(Of String)
                        Dim groups = _batchClass.AssignedGroups
                        For groupIndex As Integer = 1 To groups.Count
                            Dim group = groups.Item(groupIndex)
                            _assignedGroups.Add(group.Name)
                        Next
                    End If
                    Return _assignedGroups
                Catch ex As Exception
                    Return New List(Of String)
                End Try
            End Get
        End Property

        Public ReadOnly Property AssignedUsers As List(Of String) Implements IAdminBatchClass.AssignedUsers
            Get
                ' Exceptions are handled the same way as in AssignedGroups.
                Try
                    If _assignedUsers Is Nothing Then
                        _assignedUsers = New List(Of String)
                        Dim users = _batchClass.AssignedUsers
                        For userIndex As Integer = 1 To users.Count
                            Dim user = users.Item(userIndex)
                            _assignedUsers.Add(user.Name)
                        Next
                    End If
                    Return _assignedUsers
                Catch ex As Exception
                    Return New List(Of String)
                End Try
            End Get
        End Property
    End Class

    <CLSCompliant(False)>
    Public Class AdminDocumentClass
        Implements IAdminDocumentClass

        Private _kcDocumentClass As Object
        Private _indexFields As List(Of IAdminField)

        Public ReadOnly Property Name As String Implements IAdminDocumentClass.Name
            Get
                Return _kcDocumentClass.Name
            End Get
        End Property

        Public ReadOnly Property IndexFields As List(Of IAdminField) Implements IAdminDocumentClass.IndexFields
            Get
                ' This is the same lazy, 1-based fill as BatchFields, and an empty collection
                ' leaves an empty cached list.
                If _indexFields Is Nothing Then
                    _indexFields = New List(Of IAdminField)
                    Dim kcIndexFields = _kcDocumentClass.IndexFields
                    For fieldIndex As Integer = 1 To kcIndexFields.Count
                        Dim kcIndexField = kcIndexFields.Item(fieldIndex)
                        _indexFields.Add(New AdminIndexField(kcIndexField))
                    Next
                End If
                Return _indexFields
            End Get
        End Property

        ''' <summary>
        ''' The constructor only stores the object, so an unusable object fails only when Name or
        ''' IndexFields is first read.
        ''' </summary>
        Public Sub New(kcDocumentClass As Object)
            _kcDocumentClass = kcDocumentClass
        End Sub
    End Class
End Namespace
