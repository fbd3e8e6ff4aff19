' Builds an in-memory view of the selected batch class and the setup data around it. This covers
' its custom storage strings and batch field definitions, every form type of every document class
' under the setup element keyed by form type name, and every folder class keyed by name. The
' constructor reads all of this once; only folder class index fields load lazily.
' WorkflowBatchHistoryEntry and WorkflowCustomStorageString are thin wrappers that read an
' element's attributes on every access instead of caching them.
Imports System.Collections.Generic
Imports Galtarix.Analytics.Capture.Common.CaptureInterface.Wrapper

Namespace CaptureInterface
<CLSCompliant(False)> _
Public Class WorkflowBatchClass
    Implements IWorkflowAgentBatchClass

    ''' <summary>
    ''' Initialized here, then replaced in the constructor by the list that
    ''' WorkflowData.GetCustomStorageStrings builds.
    ''' </summary>
    Private ReadOnly _customStorageStrings As New List(Of ICustomStorageString)
    Private ReadOnly _tmGuid As String
    Private ReadOnly _batchFieldDefs As Dictionary(Of String, IWorkflowAgentField)
    Private ReadOnly _batchClassElement As IACDataElement2
    Private ReadOnly _formTypes As Dictionary(Of String, IFormtype)
    Private ReadOnly _folderClasses As New Dictionary(Of String, IWorkflowAgentFolderClass)
    Private ReadOnly _noneFormtype As New NoneFormtype()

    Public Sub New(ByVal batchClassElement As IACDataElement2, _
                   ByVal setupElement As IACDataElement2)
        _batchClassElement = batchClassElement
        _customStorageStrings = WorkflowData.GetCustomStorageStrings(batchClassElement, _
                                                                     "BatchClassCustomStorageStrings", "BatchClassCustomStorageString")
        ' Nothing when no custom storage string is named "TM.GUID"; each document class receives
        ' this value and uses it to prefix the classification result index field key.
        _tmGuid = (From css In _customStorageStrings
                   Where css.Name = "TM.GUID"
                   Select css.Value).FirstOrDefault()


        _batchFieldDefs = New Dictionary(Of String, IWorkflowAgentField)
        Dim batchFieldDefCollection As IACDataElementCollection2 = _
            _batchClassElement.FindChildElementByName("BatchFieldDefinitions"). _
            FindChildElementsByName("BatchFieldDefinition")
        For Each batchFieldDefinitionElement In batchFieldDefCollection
            Dim batchFieldDef As WorkflowAgentBatchField = _
                New WorkflowAgentBatchField(batchFieldDefinitionElement, _batchClassElement)
            ' Batch field names must be unique: a repeated name makes Dictionary.Add throw
            ' ArgumentException and aborts construction.
            _batchFieldDefs.Add(batchFieldDef.Name, batchFieldDef)
        Next

        Dim documentClassCollection As IACDataElementCollection2 = _
            setupElement.FindChildElementByName("DocumentClasses"). _
            FindChildElementsByName("DocumentClass")
        _formTypes = New Dictionary(Of String, IFormtype)()

        ' Form type names must be unique across all document classes, because they share this one
        ' dictionary; a repeat throws ArgumentException.
        For Each documentClassElement In documentClassCollection
            Dim documentClass As IWorkflowAgentDocumentClass = New WorkflowAgentDocumentClass(documentClassElement, _tmGuid)
            For Each formType In documentClass.Formtypes
                _formTypes.Add(formType.Name, formType)
            Next
        Next

        ' For safety to avoid premature garbage collection of these setup com objects
        GC.KeepAlive(documentClassCollection)

        Dim folderClassCollection As IACDataElementCollection2 = setupElement.FindChildElementByName("FolderClasses"). _
            FindChildElementsByName("FolderClass")

        ' Folder class names must be unique in the same way, and each folder class reads its index
        ' fields only when first asked.
        For Each folderClassElement In folderClassCollection
            Dim folderClass As New WorkflowAgentFolderClass(folderClassElement)
            _folderClasses.Add(folderClass.Name, folderClass)
        Next

    End Sub

    ''' <summary>
    ''' Unknown names return the shared NoneFormtype instance rather than Nothing, so callers can
    ''' read its properties without a null check; a Nothing name makes ContainsKey throw
    ''' ArgumentNullException.
    ''' </summary>
    Public ReadOnly Property GetFormType(ByVal formTypeName As String) As IFormtype _
        Implements IWorkflowAgentBatchClass.GetFormType
        Get
            If _formTypes.ContainsKey(formTypeName) Then
                Return _formTypes(formTypeName)
            End If
            Return _noneFormtype
        End Get
    End Property

    Public ReadOnly Property GetFolderClass(ByVal folderClassName As String) As IWorkflowAgentFolderClass _
        Implements IWorkflowAgentBatchClass.GetFolderClass

        Get
            ' Unlike GetFormType, an unknown folder class name throws KeyNotFoundException.
            Return _folderClasses(folderClassName)
        End Get
    End Property

    Public ReadOnly Property CustomStorageStrings() As IEnumerable(Of ICustomStorageString) _
        Implements IWorkflowAgentBatchClass.CustomStorageStrings

        Get
            Return _customStorageStrings
        End Get
    End Property

    Public Function GetDocumentClassName(ByVal formTypeName As String) As String _
        Implements IWorkflowAgentBatchClass.GetDocumentClassName

        ' A null or empty name gives an empty string; any other name not among the form types
        ' throws KeyNotFoundException instead of falling back to NoneFormtype.
        If String.IsNullOrEmpty(formTypeName) Then
            Return String.Empty
        End If
        Return _formTypes(formTypeName).DocumentClassName
    End Function

    Public ReadOnly Property BatchFields() As Dictionary(Of String, IWorkflowAgentField) _
    Implements IWorkflowAgentBatchClass.BatchFields
        Get
            Return _batchFieldDefs
        End Get

    End Property

End Class

<CLSCompliant(False)> _
Public Class WorkflowBatchHistoryEntry
    Implements IBatchHistoryEntry
    Private ReadOnly _dataElement As IACDataElement2

    Public Sub New(ByVal dataElement As IACDataElement2)
        _dataElement = dataElement
    End Sub

    Public ReadOnly Property UserId() As String Implements IBatchHistoryEntry.UserId
        Get
            Return _dataElement.Item("UserID")
        End Get
    End Property

    Public ReadOnly Property StationId() As String Implements IBatchHistoryEntry.StationId
        Get
            Return _dataElement.Item("StationID")
        End Get
    End Property

    Public ReadOnly Property StartDateTime() As String Implements IBatchHistoryEntry.StartDateTime
        Get
            Return _dataElement.Item("StartDateTime")
        End Get
    End Property
    Public ReadOnly Property EndDateTime() As String Implements IBatchHistoryEntry.EndDateTime
        Get
            Return _dataElement.Item("EndDateTime")
        End Get
    End Property

    Public ReadOnly Property ModuleId() As String Implements IBatchHistoryEntry.ModuleId
        Get
            Return _dataElement.Item("ModuleID")
        End Get
    End Property

    ''' <summary>
    ''' Produces the module ID, a colon and the start time, then the end time, user ID and station
    ''' ID, each after a tab; for example M, S, E, U and T give
    ''' "M:S&lt;tab&gt;E&lt;tab&gt;U&lt;tab&gt;T".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("{0}:{1}{2}{3}{4}{5}{6}{7}", _
                             ModuleId, StartDateTime, vbTab, EndDateTime, _
                             vbTab, UserId, vbTab, StationId)
    End Function
End Class

''' <summary>
''' Reads Name and Value from the element on every access, and the Value setter writes straight back
''' to the element, so anything else holding that element sees the change.
''' </summary>
<CLSCompliant(False)> _
Public Class WorkflowCustomStorageString
    Implements ICustomStorageString
    Private ReadOnly _dataElement As IACDataElement2

    Public Sub New(ByVal dataElement As IACDataElement2)
        _dataElement = dataElement
    End Sub

    Public ReadOnly Property Name() As String Implements ICustomStorageString.Name
        Get
            Return _dataElement.Item("Name")
        End Get
    End Property

    Public Property Value() As String Implements ICustomStorageString.Value
        Get
            Return _dataElement.Item("Value")
        End Get
        Set(ByVal value As String)
            _dataElement.Item("Value") = value
        End Set
    End Property

End Class
End Namespace
