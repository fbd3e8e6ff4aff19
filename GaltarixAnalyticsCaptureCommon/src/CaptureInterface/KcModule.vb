' Assembly-private module kinds; Unknown is zero, so it is the default value.
Namespace CaptureInterface

    Friend Enum KcModule
        Unknown = 0
        RecognitionServer = 1
        Validation = 2
    End Enum
End Namespace
