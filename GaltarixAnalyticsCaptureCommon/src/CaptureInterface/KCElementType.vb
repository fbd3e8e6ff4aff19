' Kinds of capture element: batch, folder, document and table.
Namespace CaptureInterface

    Public Enum KCElementType
        Batch
        Folder
        Document
        Table
    End Enum

End Namespace
