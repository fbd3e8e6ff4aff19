' Data handed to a workflow step about the batch being routed: the current and next module, the
' next site, the next state name, error text, and the batch and its class. The default indexer
' reads and writes batch custom storage strings by name.
Namespace CaptureInterface

    Public Interface IWorkflowData
        ReadOnly Property NextCaptureModule As ICaptureModule
        ReadOnly Property NextCaptureSite As ICaptureSite
        ReadOnly Property Batch As IBatch
        ReadOnly Property BatchClass As IWorkflowAgentBatchClass
        ReadOnly Property CurrentCaptureModule As ICaptureModule
        ReadOnly Property NextStateName As String
        ReadOnly Property ErrorText As String
        Function FeatureSupported(n As Integer) As Boolean
        Default Property BatchCustomStorageString(name As String) As String
    End Interface
End Namespace
