' Raw workflow data. Runtime and setup element trees are extracted with an integer hints argument,
' named string values go through the default indexer, and the next site, the next module and the
' next state arrive as wrapper objects.
Namespace CaptureInterface.Wrapper

    <CLSCompliant(False)>
    Public Interface IACWorkflowData2
        Function ExtractRuntimeACDataElement(hints As Integer) As IACDataElement2
        Function ExtractSetupACDataElement(hints As Integer) As IACDataElement2
        Default Property Item(name As String) As String
        ReadOnly Property NextSite As ISite2
        ReadOnly Property NextModule As IModule2
        ReadOnly Property CurrentModule As IModule2
        ReadOnly Property NextState As IState2
        ReadOnly Property ErrorText As String

        Function FeatureSupported(n As Integer) As Boolean
    End Interface

End Namespace
