Namespace CaptureInterface

    ''' <summary>
    ''' Features a workflow host may support, asked through FeatureSupported.
    ''' </summary>
    Public Enum WorkflowFeature
        PopulateValid = 1
    End Enum

End Namespace
