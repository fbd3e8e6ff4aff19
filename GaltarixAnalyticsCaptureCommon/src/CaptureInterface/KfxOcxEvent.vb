' Event codes with explicit, out-of-order values; ActionEvent casts raw action numbers to these
' codes.
Namespace CaptureInterface

Public Enum KfxOcxEvent

        KfxOcxEventContextChanged = 7

        KfxOcxEventPublishErrorsGet = 1001

        KfxOcxEventMenuClicked = 15

        KfxOcxEventBatchClassRename = 20

        KfxOcxEventSave = 8

    End Enum

End Namespace
