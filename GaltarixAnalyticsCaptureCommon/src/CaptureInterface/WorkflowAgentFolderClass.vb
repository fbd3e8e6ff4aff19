' Wraps one folder class setup element. The name is read at once, but the index field dictionary
' is built only on the first IndexFields read, and that same dictionary is returned on every later
' call.
Imports System.Collections.Generic
Imports Galtarix.Analytics.Capture.Common.CaptureInterface.Wrapper

Namespace CaptureInterface
<CLSCompliant(False)> _
Public Class WorkflowAgentFolderClass
    Implements IWorkflowAgentFolderClass

    Private _folderClassElement As IACDataElement2
    Private _name As String
    Private _indexFields As Dictionary(Of String, IWorkflowAgentField)

    Public Sub New(ByVal folderClassElement As IACDataElement2)
        _folderClassElement = folderClassElement
        _name = folderClassElement.Item("Name")
    End Sub

    Public ReadOnly Property Name() As String Implements IWorkflowAgentFolderClass.Name
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property IndexFields() As Dictionary(Of String, IWorkflowAgentField) _
        Implements IWorkflowAgentFolderClass.IndexFields

        Get
            ' The element reference kept from the constructor lets this lazy build walk its
            ' IndexFieldDefinitions children later; two definitions with the same name make
            ' Dictionary.Add throw ArgumentException.
            If (_indexFields Is Nothing) Then
                _indexFields = New Dictionary(Of String, IWorkflowAgentField)
                Dim indexFieldDefCollection As IACDataElementCollection2 = _
                    _folderClassElement.FindChildElementByName("IndexFieldDefinitions"). _
                    FindChildElementsByName("IndexFieldDefinition")

                For Each indexFieldDefElement In indexFieldDefCollection
                    Dim field As IWorkflowAgentField = New WorkflowAgentIndexField(indexFieldDefElement)
                    _indexFields.Add(field.Name, field)
                Next
            End If
            Return _indexFields
        End Get
    End Property
End Class
End Namespace
