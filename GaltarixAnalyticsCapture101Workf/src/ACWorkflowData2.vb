' Adapts the SDK workflow data handed to a workflow agent to the common wrapper interface. The
' constructor wraps the next site, next module, current module and next state once, and their
' properties return those cached wrappers. Other members forward to the SDK object on every call.
' Extracted data elements are wrapped in ACDataElement2, and FeatureSupported reaches the SDK by
' late binding.
Imports Galtarix.Analytics.Capture.Common
Imports Galtarix.Capture.SDK.Data

<CLSCompliant(False)>
Public Class ACWorkflowData2
    Implements CaptureInterface.Wrapper.IACWorkflowData2

    Private _acWorkflowData As Galtarix.Capture.SDK.Workflow.IACWorkflowData
    Private _nextSite As Site2
    Private _nextModule As Module2
    Private _currentModule As Module2
    Private _nextState As State2


    Public Sub New(ByVal acWorkflowData As Galtarix.Capture.SDK.Workflow.IACWorkflowData)
        _acWorkflowData = acWorkflowData
        ' Each wrapper is built even when the SDK value is Nothing. Site2, Module2 and State2 then
        ' return Nothing from their properties instead of failing.
        _nextSite = New Site2(acWorkflowData.NextSite)
        _nextModule = New Module2(acWorkflowData.NextModule)
        _currentModule = New Module2(acWorkflowData.CurrentModule)
        _nextState = New State2(acWorkflowData.NextState)
    End Sub

    Public Function ExtractRuntimeACDataElement(hints As Integer) As CaptureInterface.Wrapper.IACDataElement2 Implements CaptureInterface.Wrapper.IACWorkflowData2.ExtractRuntimeACDataElement
        Return New ACDataElement2(_acWorkflowData.ExtractRuntimeACDataElement(hints))
    End Function

    Public Function ExtractSetupACDataElement(hints As Integer) As CaptureInterface.Wrapper.IACDataElement2 Implements CaptureInterface.Wrapper.IACWorkflowData2.ExtractSetupACDataElement
        Return New ACDataElement2(_acWorkflowData.ExtractSetupACDataElement(hints))
    End Function

    ''' <summary>
    ''' Exposed to interface callers as Item. Each get or set goes straight to the batch's custom
    ''' storage on the SDK object.
    ''' </summary>
    Public Property BatchCustomStorageString(name As String) As String Implements CaptureInterface.Wrapper.IACWorkflowData2.Item
        Get
            Return _acWorkflowData.BatchCustomStorageString(name)
        End Get
        Set(value As String)
            _acWorkflowData.BatchCustomStorageString(name) = value
        End Set
    End Property

    Public ReadOnly Property NextSite() As CaptureInterface.Wrapper.ISite2 Implements CaptureInterface.Wrapper.IACWorkflowData2.NextSite
        Get
            Return _nextSite
        End Get
    End Property

    Public ReadOnly Property NextModule() As CaptureInterface.Wrapper.IModule2 Implements CaptureInterface.Wrapper.IACWorkflowData2.NextModule
        Get
            Return _nextModule
        End Get
    End Property

    Public ReadOnly Property CurrentModule() As CaptureInterface.Wrapper.IModule2 Implements CaptureInterface.Wrapper.IACWorkflowData2.CurrentModule
        Get
            Return _currentModule
        End Get
    End Property

    Public ReadOnly Property NextState() As CaptureInterface.Wrapper.IState2 Implements CaptureInterface.Wrapper.IACWorkflowData2.NextState
        Get
            Return _nextState
        End Get
    End Property

    Public ReadOnly Property ErrorText() As String Implements CaptureInterface.Wrapper.IACWorkflowData2.ErrorText
        Get
            Return _acWorkflowData.ErrorText
        End Get
    End Property

    Public Function FeatureSupported(n As Integer) As Boolean Implements CaptureInterface.Wrapper.IACWorkflowData2.FeatureSupported
        Try
            ' The method is looked up by name at run time, so an SDK object without it raises an
            ' exception here rather than failing to compile. That failure, and any other, such as
            ' a result CBool cannot convert, makes the method return False.
            Return CBool(CallByName(_acWorkflowData, "FeatureSupported", CallType.Method, n))
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
