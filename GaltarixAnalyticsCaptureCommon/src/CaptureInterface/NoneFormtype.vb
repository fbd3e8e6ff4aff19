' Supplies an empty IFormtype that WorkflowBatchClass.GetFormType returns for unknown form type
' names. Callers get blank names, zero registration confidence and no index fields instead of
' Nothing.
Imports System.Collections.Generic

Namespace CaptureInterface
<CLSCompliant(False)> _
Public Class NoneFormtype
    Implements IFormtype

    Public ReadOnly Property Name() As String Implements IFormtype.Name
        Get
            Return ""
        End Get

    End Property

    Public ReadOnly Property ClassificationResultIndexFieldName() As String _
        Implements IFormtype.ClassificationResultIndexFieldName
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property DocumentClassName() As String _
        Implements IFormtype.DocumentClassName
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property IndexFieldDefinitions() As Dictionary(Of String, IWorkflowAgentField) _
        Implements IFormtype.IndexFieldDefinitions
        Get
            ' A new empty dictionary on every read, so entries a caller adds are not kept between
            ' reads.
            Return New Dictionary(Of String, IWorkflowAgentField)()
        End Get
    End Property

    Public ReadOnly Property RegistrationConfidence() As Integer _
        Implements IFormtype.RegistrationConfidence

        Get
            Return 0
        End Get
    End Property

    Public Function GetValidByKCRecognition(ByVal confidence As Integer) As Nullable(Of Boolean) _
        Implements IFormtype.GetValidByKCRecognition

        ' Nothing here means no verdict, unlike Formtype, which always returns True or False.
        Return Nothing
    End Function

End Class
End Namespace
