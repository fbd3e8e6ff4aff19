' Wraps one FormType setup element as an IFormtype. The constructor reads the element's name and
' two confidence thresholds once, so later reads never touch the element again. The caller
' supplies the document class name, the index field dictionary and the classification result index
' field name; WorkflowAgentDocumentClass passes the same dictionary to every form type of a
' document class. Every field is read-only, so an instance never changes after construction.
Imports System.Collections.Generic
Imports Galtarix.Analytics.Capture.Common.CaptureInterface.Wrapper

Namespace CaptureInterface
<CLSCompliant(False)> _
Public Class Formtype
    Implements IFormtype

    Private ReadOnly _name As String
    Private ReadOnly _classificationResultIndexFieldName As String
    Private ReadOnly _documentClassName As String
    Private ReadOnly _indexFieldDefinitions As Dictionary(Of String, IWorkflowAgentField)
    Private ReadOnly _indexZoneConfidence As Int32
    Private ReadOnly _registrationConfidence As Int32

    Public Sub New(ByVal formTypeElement As IACDataElement2, _
                   ByVal documentClassName As String, _
                   ByVal indexFieldDefinitions As Dictionary(Of String, IWorkflowAgentField), _
                   ByVal classificationResultIndexFieldName As String)
        _name = formTypeElement.Item("Name")
        _documentClassName = documentClassName
        _indexFieldDefinitions = indexFieldDefinitions
        _classificationResultIndexFieldName = classificationResultIndexFieldName
        ' CInt throws InvalidCastException when the attribute text is empty or not numeric, so a
        ' malformed element stops construction here.
        _indexZoneConfidence = CInt(formTypeElement.Item("IndexZoneConfidence"))
        _registrationConfidence = CInt(formTypeElement.Item("RegistrationConfidence"))
    End Sub

    Public ReadOnly Property Name() As String Implements IFormtype.Name
        Get
            Return _name
        End Get

    End Property

    Public ReadOnly Property ClassificationResultIndexFieldName() As String _
        Implements IFormtype.ClassificationResultIndexFieldName
        Get
            Return _classificationResultIndexFieldName
        End Get
    End Property

    Public ReadOnly Property DocumentClassName() As String _
        Implements IFormtype.DocumentClassName
        Get
            Return _documentClassName
        End Get
    End Property

    Public ReadOnly Property IndexFieldDefinitions() As Dictionary(Of String, IWorkflowAgentField) _
        Implements IFormtype.IndexFieldDefinitions
        Get
            Return _indexFieldDefinitions
        End Get
    End Property

    Public ReadOnly Property RegistrationConfidence() As Integer _
        Implements IFormtype.RegistrationConfidence

        Get
            Return _registrationConfidence
        End Get
    End Property

    ''' <summary>
    ''' True when the given confidence reaches IndexZoneConfidence: with a threshold of 80, a
    ''' confidence of 80 or 85 gives True and 79 gives False; this class never returns Nothing.
    ''' </summary>
    Public Function GetValidByKCRecognition(ByVal confidence As Integer) As Nullable(Of Boolean) _
        Implements IFormtype.GetValidByKCRecognition

        Return _indexZoneConfidence <= confidence
    End Function

End Class
End Namespace
