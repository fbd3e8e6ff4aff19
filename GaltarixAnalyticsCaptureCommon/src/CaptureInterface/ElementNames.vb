' Collects string constants for element names. Most come in pairs where the collection name holds
' the plural form and the element name the singular, for example "BatchClasses" with "BatchClass".
Namespace CaptureInterface
Public Class ElementNames
    ''' <summary>
    ''' Batch is the only element here without a matching collection constant.
    ''' </summary>
    Public Const BatchElementName = "Batch"
    ''' <summary>
    ''' Each CollectionName constant is directly followed by its ElementName constant, giving
    ''' nineteen such pairs below.
    ''' </summary>
    Public Const BatchClassCollectionName = "BatchClasses"
    Public Const BatchClassElementName = "BatchClass"
    Public Const DocumentClassCollectionName = "DocumentClasses"
    Public Const DocumentClassElementName = "DocumentClass"
    Public Const FolderClassCollectionName = "FolderClasses"
    Public Const FolderClassElementName = "FolderClass"
    Public Const FormTypeCollectionName = "FormTypes"
    Public Const FormTypeElementName = "FormType"
    Public Const IndexFieldDefinitionCollectionName = "IndexFieldDefinitions"
    Public Const IndexFieldDefinitionElementName = "IndexFieldDefinition"
    ''' <summary>
    ''' Plurals are not always formed by adding s: "BatchHistoryEntries" pairs with
    ''' "BatchHistoryEntry", and the class collections add "es".
    ''' </summary>
    Public Const BatchHistoryEntryCollectionName = "BatchHistoryEntries"
    Public Const BatchHistoryEntryElementName = "BatchHistoryEntry"
    Public Const BatchFieldCollectionName = "BatchFields"
    Public Const BatchFieldElementName = "BatchField"
    ''' <summary>
    ''' Custom storage strings have a separate pair of names for each owner: batch class, document
    ''' class, index field and document.
    ''' </summary>
    Public Const BatchClassCustomStorageStringCollectionName = "BatchClassCustomStorageStrings"
    Public Const BatchClassCustomStorageStringElementName = "BatchClassCustomStorageString"
    Public Const DocumentClassCustomStorageStringCollectionName = "DocumentClassCustomStorageStrings"
    Public Const DocumentClassCustomStorageStringElementName = "DocumentClassCustomStorageString"
    Public Const IndexFieldCustomStorageStringCollectionName = "IndexFieldCustomStorageStrings"
    Public Const IndexFieldCustomStorageStringElementName = "IndexFieldCustomStorageString"
    Public Const BatchFieldDefinitionCollectionName = "BatchFieldDefinitions"
    Public Const BatchFieldDefinitionElementName = "BatchFieldDefinition"
    Public Const PageCollectionName = "Pages"
    Public Const PageElementName = "Page"
    Public Const DocumentCollectionName = "Documents"
    Public Const DocumentElementName = "Document"
    ''' <summary>
    ''' Instance names such as Folder and class names such as FolderClass are separate constants
    ''' with different values.
    ''' </summary>
    Public Const TableCollectionName = "Tables"
    Public Const TableElementName = "Table"
    Public Const FolderCollectionName = "Folders"
    Public Const FolderElementName = "Folder"
    Public Const IndexFieldCollectionName = "IndexFields"
    Public Const IndexFieldElementName = "IndexField"
    Public Const TableRowCollectionName = "TableRows"
    Public Const TableRowElementName = "TableRow"
    Public Const DocumentCustomStorageStringCollectionName = "DocumentCustomStorageStrings"
    Public Const DocumentCustomStorageStringElementName = "DocumentCustomStorageString"
    Public Const RecognitionProfileCollectionName = "RecognitionProfiles"
    Public Const RecognitionProfileElementName = "RecognitionProfile"
End Class
End Namespace
