' Stand-in for the capture administration module's objects, over the setup part of the data file:
' just the members the project's setup classes call late-bound. It is not the host's own module.
Imports Microsoft.VisualBasic

''' <summary>
''' The admin application: the active batch class, and the menu entries the setup registered.
''' </summary>
Public Class AdminApplication
    Public ReadOnly Menus As New List(Of String)
    Private ReadOnly _setup As XmlElement
    Private ReadOnly _batchClass As XmlElement

    Public Sub New(setup As XmlElement, batchClassName As String)
        _setup = setup
        _batchClass = DirectCast(setup.SelectSingleNode(String.Format("BatchClasses/BatchClass[@Name='{0}']", batchClassName)), XmlElement)
        If _batchClass Is Nothing Then Throw New ArgumentException("No batch class " & batchClassName)
    End Sub

    Public ReadOnly Property ActiveBatchClass As AdminItem
        Get
            Return New AdminItem(_batchClass, "BatchClass", _setup)
        End Get
    End Property

    Public Sub AddMenu(eventText As String, menuText As String, menuLocation As String, ByRef menuBarText As String)
        Menus.Add(eventText)
    End Sub
End Class

''' <summary>
''' A batch class, document or folder class, field, queue, group or user. Collections count from 1.
''' </summary>
Public Class AdminItem
    Private ReadOnly _element As XmlElement
    Private ReadOnly _owner As String
    Private ReadOnly _setup As XmlElement

    Public Sub New(element As XmlElement, owner As String, setup As XmlElement)
        _element = element
        _owner = owner
        _setup = setup
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return _element.GetAttribute("Name")
        End Get
    End Property

    Public ReadOnly Property FieldType As Object
        Get
            Return New With {.Name = _element.GetAttribute("FieldType")}
        End Get
    End Property

    ''' <summary>
    ''' Kept on the element, in the collection the workflow agent reads at run time.
    ''' </summary>
    Public Property CustomStorageString(name As String) As String
        Get
            Dim css = FindCustomStorageString(name)
            Return If(css Is Nothing, "", css.GetAttribute("Value"))
        End Get
        Set(value As String)
            Dim css = FindCustomStorageString(name)
            If css Is Nothing Then
                css = _element(_owner & "CustomStorageStrings").AppendChild(_element.OwnerDocument.CreateElement(_owner & "CustomStorageString"))
                css.SetAttribute("Name", name)
            End If
            css.SetAttribute("Value", value)
        End Set
    End Property

    Private Function FindCustomStorageString(name As String) As XmlElement
        Return DirectCast(_element.SelectSingleNode(String.Format("{0}CustomStorageStrings/{0}CustomStorageString[@Name='{1}']", _owner, name)), XmlElement)
    End Function

    Public Function IsInvokeWFAOnBatchDelete(uniqueId As String) As Boolean
        Return _element.GetAttribute("InvokeWFAOnBatchDelete") = "1"
    End Function

    Public ReadOnly Property BatchFields As Collection
        Get
            Return Items(_element, "BatchFieldDefinitions/BatchFieldDefinition", "BatchField")
        End Get
    End Property

    Public ReadOnly Property DocumentClasses As Collection
        Get
            Return Items(_setup, "DocumentClasses/DocumentClass", "DocumentClass")
        End Get
    End Property

    Public ReadOnly Property FolderClasses As Collection
        Get
            Return Items(_setup, "FolderClasses/FolderClass", "FolderClass")
        End Get
    End Property

    Public ReadOnly Property IndexFields As Collection
        Get
            Return Items(_element, "IndexFieldDefinitions/IndexFieldDefinition", "IndexField")
        End Get
    End Property

    Public ReadOnly Property AssignedQueues As Collection
        Get
            Return Items(_element, "AssignedQueues/Queue", "")
        End Get
    End Property

    Public ReadOnly Property AssignedGroups As Collection
        Get
            Return Items(_element, "AssignedGroups/Group", "")
        End Get
    End Property

    Public ReadOnly Property AssignedUsers As Collection
        Get
            Return Items(_element, "AssignedUsers/User", "")
        End Get
    End Property

    Private Function Items(parent As XmlElement, path As String, owner As String) As Collection
        Items = New Collection()
        For Each element As XmlElement In parent.SelectNodes(path)
            Items.Add(New AdminItem(element, owner, _setup))
        Next
    End Function
End Class
