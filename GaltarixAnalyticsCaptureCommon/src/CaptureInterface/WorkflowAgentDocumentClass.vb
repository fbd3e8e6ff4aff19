Imports System.Collections.Generic
Imports System.Linq
Imports Galtarix.Analytics.Capture.Common.CaptureInterface.Wrapper

Namespace CaptureInterface
''' <summary>
''' Builds the form types of one document class, all sharing its index field definitions and
''' classification result index field name.
''' </summary>
<CLSCompliant(False)> _
Public Class WorkflowAgentDocumentClass
    Implements IWorkflowAgentDocumentClass

    Private ReadOnly _formTypes As List(Of IFormtype)

    Public Sub New(ByVal documentClassElement As IACDataElement2, ByVal tmGuid As String)

        Dim documentClassName As String = documentClassElement.Item("Name")
        Dim customStorageStrings As List(Of ICustomStorageString) = WorkflowData.GetCustomStorageStrings(documentClassElement, _
                                                                                                         "DocumentClassCustomStorageStrings", "DocumentClassCustomStorageString")
        Dim classificationResultIndexFieldName As String = Nothing

        ' The key is the batch class TM.GUID followed by ":TM.ClassificationResultIndexField".
        ' Only the first match is used.
        For Each css In customStorageStrings.Where(Function(c) c.Name = tmGuid & ":TM.ClassificationResultIndexField")
            ' There is no explicit way to get classification result index field name.
            ' Windows Script Host on the administration module implied that this value
            ' is stored in the css and finds that by guessing that it has the string ":TM.ClassificationResultIndexField"
            ' We do the same to retrieve this value. We could not find a setup data element associated 
            ' the batch class classificaiton result indexfield.
            classificationResultIndexFieldName = css.Value
            Exit For
        Next

        ' With no matching entry the name is empty, so Formtype never holds Nothing for it.
        If classificationResultIndexFieldName Is Nothing Then
            classificationResultIndexFieldName = ""
        End If
        ' Get all the fields that are defined in the index field definitions.
        Dim indexFieldDefinitions As Dictionary(Of String, IWorkflowAgentField) = New Dictionary(Of String, IWorkflowAgentField)
        Dim indexFieldDefCollection As IACDataElementCollection2 = _
                    documentClassElement.FindChildElementByName("IndexFieldDefinitions"). _
                    FindChildElementsByName("IndexFieldDefinition")
        For Each indexFieldDefElement In indexFieldDefCollection
            Dim field As IWorkflowAgentField = New WorkflowAgentIndexField(indexFieldDefElement)
            ' A repeated index field name throws and fails the whole batch class construction.
            indexFieldDefinitions.Add(field.Name, field)
        Next

        Dim formTypeCollection As IACDataElementCollection2 = _
            documentClassElement.FindChildElementByName("FormTypes"). _
            FindChildElementsByName("FormType")

        _formTypes = New List(Of IFormtype)

        For Each formTypeElement In formTypeCollection
            Dim formType As IFormtype = _
                New Formtype(formTypeElement, documentClassName, indexFieldDefinitions, classificationResultIndexFieldName)

            _formTypes.Add(formType)
        Next
    End Sub

    Public ReadOnly Property Formtypes() As List(Of IFormtype) Implements IWorkflowAgentDocumentClass.Formtypes
        Get
            Return _formTypes
        End Get
    End Property
End Class
End Namespace
