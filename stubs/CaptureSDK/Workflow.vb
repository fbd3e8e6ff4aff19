' Stand-in for the capture host's SDK (workflow agent interfaces) and the host's side of them,
' written from the calls the analytics plug-in makes. It is not the host's own library.
Imports Galtarix.Capture.SDK.Data

Namespace Workflow

    Public Interface IACWorkflowAgent
        Sub ProcessWorkflow(ByRef workflowData As IACWorkflowData)
    End Interface

    Public Interface IACWorkflowData
        Function ExtractRuntimeACDataElement(hints As Integer) As IACDataElement
        Function ExtractSetupACDataElement(hints As Integer) As IACDataElement
        Property BatchCustomStorageString(name As String) As String
        ReadOnly Property NextSite As IACWorkflowSite
        ReadOnly Property NextModule As IACWorkflowModule
        ReadOnly Property CurrentModule As IACWorkflowModule
        ReadOnly Property NextState As IACWorkflowState
        ReadOnly Property ErrorText As String
    End Interface

    Public Interface IACWorkflowModule
        ReadOnly Property ID As String
        ReadOnly Property Name As String
    End Interface

    Public Interface IACWorkflowSite
        ReadOnly Property Name As String
        ReadOnly Property SiteGUID As String
    End Interface

    Public Interface IACWorkflowState
        ReadOnly Property Name As String
    End Interface

    ''' <summary>
    ''' A module (ID and name), a site (name and GUID in ID) or a state (name only).
    ''' </summary>
    Public Class ACWorkflowItem
        Implements IACWorkflowModule, IACWorkflowSite, IACWorkflowState

        Public Sub New(name As String, Optional id As String = Nothing)
            Me.Name = name
            Me.ID = id
        End Sub

        Public ReadOnly Property ID As String Implements IACWorkflowModule.ID, IACWorkflowSite.SiteGUID
        Public ReadOnly Property Name As String Implements IACWorkflowModule.Name, IACWorkflowSite.Name, IACWorkflowState.Name
    End Class

    ''' <summary>
    ''' One workflow step over a runtime element (holding the Batch) and a setup element. The batch
    ''' custom storage strings live on the batch element; reading one that was never written throws.
    ''' </summary>
    Public Class ACWorkflowData
        Implements IACWorkflowData

        Private ReadOnly _runtime As ACDataElement
        Private ReadOnly _setup As ACDataElement
        Public ReadOnly Features As New List(Of Integer)

        Public Sub New(runtime As ACDataElement, setup As ACDataElement)
            _runtime = runtime
            _setup = setup
        End Sub

        Public Property CurrentModule As IACWorkflowModule Implements IACWorkflowData.CurrentModule
        Public Property NextModule As IACWorkflowModule Implements IACWorkflowData.NextModule
        Public Property NextSite As IACWorkflowSite Implements IACWorkflowData.NextSite
        Public Property NextState As IACWorkflowState Implements IACWorkflowData.NextState
        Public Property ErrorText As String Implements IACWorkflowData.ErrorText

        Public Function ExtractRuntimeACDataElement(hints As Integer) As IACDataElement Implements IACWorkflowData.ExtractRuntimeACDataElement
            Return _runtime
        End Function

        Public Function ExtractSetupACDataElement(hints As Integer) As IACDataElement Implements IACWorkflowData.ExtractSetupACDataElement
            Return _setup
        End Function

        Public Function FeatureSupported(n As Integer) As Boolean
            Return Features.Contains(n)
        End Function

        Public Property BatchCustomStorageString(name As String) As String Implements IACWorkflowData.BatchCustomStorageString
            Get
                Dim css = Storage().FindChildElementByAttribute("BatchCustomStorageString", "Name", name)
                If css Is Nothing Then Throw New ArgumentException("No batch custom storage string " & name)
                Return css.AttributeValue("Value")
            End Get
            Set(value As String)
                Dim css = Storage().FindChildElementByAttribute("BatchCustomStorageString", "Name", name)
                If css Is Nothing Then
                    css = Storage().CreateChildElement("BatchCustomStorageString")
                    css.AttributeValue("Name") = name
                End If
                css.AttributeValue("Value") = value
            End Set
        End Property

        Private Function Storage() As IACDataElement
            Dim batch = _runtime.FindChildElementByName("Batch")
            Return If(batch.FindChildElementByName("BatchCustomStorageStrings"), batch.CreateChildElement("BatchCustomStorageStrings"))
        End Function
    End Class

End Namespace
