' Builds an analytics snapshot of one capture batch from its workflow data element tree. The
' snapshot holds the batch header attributes, history entries, pages, batch fields, and the
' documents found at the root and inside nested folders. The constructor does all the work in a
' fixed order and fills private lists that the read-only properties then expose.
' GetDocumentsFromFolders walks folders depth first and calls GetDocuments at each level. Both
' rely on GetFields, which filters field elements, may rewrite their Valid attribute, masks
' secured values, and records each document's classification result in a cache that
' GetDocumentType reads.
Imports Galtarix.Analytics.Capture.Common.Ixbedor.EventListener
Imports Galtarix.Analytics.Capture.Common.CaptureInterface.Wrapper

Namespace CaptureInterface
    <CLSCompliant(False)>
    Public Class WorkflowBatch
        Implements IBatch

#Region "Private Variables"

        Private Const ValidFlag As Integer = 1

        ''' <summary>
        ''' These flags are Shared, so whether the Valid, UserChanged, ValueChanged and ValidChanged
        ''' attributes exist is checked once per process, on the first field element GetFields sees.
        ''' Every later batch in the process reuses that answer.
        ''' </summary>
        Private Shared _attributesInitialized As Boolean
        Private Shared _attributeValidExists As Boolean
        Private Shared _attributeUserChangedExists As Boolean
        Private Shared _attributeValueChangedExists As Boolean
        Private Shared _attributeValidChangedExists As Boolean

        ''' <summary>
        ''' Keyed by the document element object. GetFields fills it when a field's name matches the
        ''' form type's classification result field, and GetDocumentType reads it afterwards. The
        ''' first value stored for an element is kept.
        ''' </summary>
        Private ReadOnly _ktmDocumentTypeCache As New Dictionary(Of IACDataElement2, String)
        Private ReadOnly _batchElement As IACDataElement2
        Private ReadOnly _batchHistoryEntries As New List(Of IBatchHistoryEntry)
        ''' <summary>
        ''' Holds pages from every level: loose batch pages added by the constructor with no
        ''' document GUID, then each document's pages tagged with that document's GUID.
        ''' </summary>
        Private ReadOnly _pages As New List(Of Ixbedor.EventListener.Page)
        ''' <summary>
        ''' Filled in traversal order: root documents first, then the documents of each folder,
        ''' depth first. OrderNumber is taken from this list's count.
        ''' </summary>
        Private ReadOnly _documents As New List(Of Ixbedor.EventListener.Document)
        Private ReadOnly _folders As New List(Of IFolder)
        Private ReadOnly _batchClass As IWorkflowAgentBatchClass
        Private ReadOnly _workflowData As IWorkflowData
        Private ReadOnly _module As KcModule
        Private ReadOnly _securedFields As List(Of String)
        ''' <summary>
        ''' Becomes True in GetFields once field elements are known to carry a Valid attribute. From
        ''' then on, unchanged fields are skipped (except on a first session) and secured values are
        ''' masked.
        ''' </summary>
        Private _changedFieldsOnly As Boolean = False

#End Region ' Private Variables

#Region "Constructor"

        ''' <summary>
        ''' Order matters here. The feature flag, module kind and secured field list must be set
        ''' before any GetFields call reads them. History entries must be loaded before the batch
        ''' fields, because isFirstSession is true only when the batch has exactly one history
        ''' entry.
        ''' </summary>
        Public Sub New(workflowData As IWorkflowData, batchElement As IACDataElement2, batchClass As IWorkflowAgentBatchClass)
            _batchElement = batchElement
            _batchClass = batchClass
            _workflowData = workflowData
            _securedFields = GetSecureFields()
            _supportPopulateValidFeature = workflowData.FeatureSupported(WorkflowFeature.PopulateValid)

            ' The capture module id selects the validity handling in GetFields and the confidence
            ' rule in GetDocuments: "fp.exe" maps to RecognitionServer, "index.exe" maps to
            ' Validation, and any other id maps to Unknown, which skips both.
            Select Case _workflowData.CurrentCaptureModule.Id
                Case "fp.exe"
                    _module = KcModule.RecognitionServer
                Case "index.exe"
                    _module = KcModule.Validation
                Case Else
                    _module = KcModule.Unknown
            End Select

            Dim batchHistoryEntries = batchElement.FindChildElementByName("BatchHistoryEntries").FindChildElementsByName("BatchHistoryEntry")
            For Each batchHistoryEntry As IACDataElement2 In batchHistoryEntries
                Dim newBatchHistoryEntry = New WorkflowBatchHistoryEntry(batchHistoryEntry)
                _batchHistoryEntries.Add(newBatchHistoryEntry)
            Next

            ' Keeps the element collection reachable until the loop over it has finished.
            GC.KeepAlive(batchHistoryEntries)

            ' Reads only the Pages directly under the batch element, so these pages get no
            ' document GUID.
            GetPages(_batchElement)
            _fields = GetFields(_batchElement, KCElementType.Batch, Nothing, Nothing, Nothing, 1, BatchHistoryEntries.Count = 1)
            ' Starts the folder walk at the batch root with no inherited folder fields, folder
            ' level 1 and an empty label, so root documents are labelled "1", "2", and so on.
            GetDocumentsFromFolders(batchElement, batchClass, New List(Of Galtarix.Analytics.Capture.Common.Ixbedor.EventListener.Field), 1, String.Empty)
        End Sub

#End Region 'Constructor

#Region "Properties"

        ''' <summary>
        ''' The header properties read the batch element attribute on each call rather than caching
        ''' it.
        ''' </summary>
        Public ReadOnly Property Name As String Implements IBatch.Name
            Get
                Return _batchElement("Name")
            End Get
        End Property

        Public ReadOnly Property ExternalBatchId As String Implements IBatch.ExternalBatchId
            Get
                Return _batchElement("ExternalBatchID")
            End Get
        End Property

        Public ReadOnly Property BatchGuid As String Implements IBatch.BatchGuid
            Get
                Return _batchElement("BatchGUID")
            End Get
        End Property

        Public ReadOnly Property BatchClassName As String Implements IBatch.BatchClassName
            Get
                Return _batchElement("BatchClassName")
            End Get
        End Property

        Public ReadOnly Property CreationTimeZone As String Implements IBatch.CreationTimeZone
            Get
                Return _batchElement("CreationTimeZone")
            End Get
        End Property

        Public ReadOnly Property CreationDateTime As String Implements IBatch.CreationDateTime
            Get
                Return _batchElement("CreationDateTime")
            End Get
        End Property

        Public ReadOnly Property BatchReferenceId As String Implements IBatch.BatchReferenceId
            Get
                Return _batchElement("BatchReferenceID")
            End Get
        End Property

        Public ReadOnly Property Priority As String Implements IBatch.Priority
            Get
                Return _batchElement("Priority")
            End Get
        End Property

        Public ReadOnly Property BatchHistoryEntries As IEnumerable(Of IBatchHistoryEntry) Implements IBatch.BatchHistoryEntries
            Get
                Return _batchHistoryEntries
            End Get
        End Property

        Public ReadOnly Property Pages As IEnumerable(Of Galtarix.Analytics.Capture.Common.Ixbedor.EventListener.Page) Implements IBatch.Pages
            Get
                Return _pages
            End Get
        End Property

        Public ReadOnly Property Folders As IEnumerable(Of IFolder) Implements IBatch.Folders
            Get
                Return _folders
            End Get
        End Property

        Public ReadOnly Property Documents As IEnumerable(Of Ixbedor.EventListener.Document) Implements IBatch.Documents
            Get
                Return _documents
            End Get
        End Property


        ''' <summary>
        '''      Gets whether only the changed fields will be sent.
        ''' </summary>
        Public ReadOnly Property ChangedFieldsOnly As Boolean Implements IBatch.ChangedFieldsOnly
            Get
                Return _changedFieldsOnly
            End Get
        End Property

        Public ReadOnly Property Fields As IEnumerable(Of Galtarix.Analytics.Capture.Common.Ixbedor.EventListener.Field) Implements IBatch.Fields
            Get
                Return _fields
            End Get
        End Property

#End Region ' Properties

#Region "Fields"

        ''' <summary>
        ''' Batch-level fields only. Document, folder and table fields are attached to each
        ''' document's Fields array instead.
        ''' </summary>
        Private ReadOnly _fields As List(Of Galtarix.Analytics.Capture.Common.Ixbedor.EventListener.Field)
#End Region ' Fields

#Region "Methods"

        ''' <summary>
        ''' Appends one Page per Page child of the element to the shared _pages list and returns how
        ''' many it added, which GetDocuments stores as the document's page count.
        ''' </summary>
        Private Function GetPages(element As IACDataElement2, Optional documentGuid As String = Nothing) As Integer
            Dim pageElements As IACDataElementCollection2 = element.FindChildElementByName("Pages").FindChildElementsByName("Page")

            For idx As Integer = 0 To pageElements.Count - 1
                Dim pageElement As IACDataElement2 = pageElements.ElementAtOrDefault(idx)
                Dim page As New Ixbedor.EventListener.Page20
                page.PageId = pageElement("ImageID")
                ' Left as Nothing when the element has no PageGUID attribute.
                page.PageGUID = If(pageElement.AttributeExists("PageGUID"), pageElement("PageGUID"), Nothing)
                page.QC_LaterDigitalSignature = pageElement("QC_LaterDigitalSignature")
                page.DocumentGuid = documentGuid
                ' Only the exact string "1" marks a page as rejected. Any other value, including
                ' empty, gives False.
                page.Rejected = pageElement("Rejected") = "1"
                page.Note = pageElement("Note")
                page.ImageFile = pageElement("ImageFile")

                _pages.Add(page)
            Next
            Return pageElements.Count
        End Function

        ''' <summary>
        ''' Returns Nothing when GetFields found no classification result field for this document
        ''' element. The cache must already be filled, so it can only be called after GetFields has
        ''' run for that document.
        ''' </summary>
        Private Function GetDocumentType(documentElement As IACDataElement2) As String
            Dim documentType As String = Nothing
            If _ktmDocumentTypeCache.ContainsKey(documentElement) Then
                documentType = _ktmDocumentTypeCache(documentElement)
            End If
            Return documentType
        End Function

        ''' <summary>
        ''' Builds a Document20 for each Document child of parentElement and appends it to
        ''' _documents. The document's fields are the inherited folder fields followed by its own
        ''' index and table fields. Its classification values come from custom storage strings, the
        ''' capture module and any stored SystemClassified value.
        ''' </summary>
        Private Sub GetDocuments(parentElement As IACDataElement2, batchClass As IWorkflowAgentBatchClass, parentFolderFields As List(Of Galtarix.Analytics.Capture.Common.Ixbedor.EventListener.Field), parentLabel As String)
            Dim documentElements As IACDataElementCollection2 = parentElement.
                                                                    FindChildElementByName("Documents").
                                                                    FindChildElementsByName("Document")
            Dim allCustoms As List(Of Ixbedor.EventListener.Custom)
            For i = 0 To documentElements.Count - 1
                Dim documentElement As IACDataElement2 = documentElements.ElementAtOrDefault(i)
                Dim document As Galtarix.Analytics.Capture.Common.Ixbedor.EventListener.Document20
                document = New Galtarix.Analytics.Capture.Common.Ixbedor.EventListener.Document20

                document.DocNumber = documentElement("UniqueID")
                document.DocumentGuid = documentElement("BatchDocGUID")
                document.FormType = documentElement("FormTypeName")
                document.Rejected = documentElement("Rejected") = "1"
                document.Note = documentElement("Note")
                If documentElement.AttributeExists("ProcessingTime") Then
                    Dim processingTime As String = documentElement("ProcessingTime")
                    ' A missing or empty ProcessingTime leaves the property at its default. A
                    ' non-numeric value would make CInt throw.
                    If Not String.IsNullOrEmpty(processingTime) Then
                        document.ProcessingTime = CInt(processingTime)
                    End If
                End If

                ' Root documents get a plain number. Documents in folders get the folder label
                ' plus "D" and their position, for example "F1F2D3" for the third document in the
                ' second subfolder of the first root folder.
                If String.IsNullOrEmpty(parentLabel) Then
                    document.Label = CStr(i + 1)
                Else
                    document.Label = String.Format("{0}D{1}", parentLabel, i + 1)
                End If
                ' Looks up the form type from the batch class by the document's form type name.
                ' DocClass, field filtering, validity and registration confidence all depend on
                ' it.
                Dim formtype As IFormtype = batchClass(document.FormType)
                document.DocClass = formtype.DocumentClassName
                Dim fields As List(Of Galtarix.Analytics.Capture.Common.Ixbedor.EventListener.Field)
                ' Copies the parent folder fields first, so every document gets its own list and
                ' adding its fields does not change the shared parent list.
                fields = New List(Of Galtarix.Analytics.Capture.Common.Ixbedor.EventListener.Field)(parentFolderFields)
                ' Must run before GetDocumentType, because this call is what puts the document's
                ' classification result into _ktmDocumentTypeCache.
                fields.AddRange(GetFields(documentElement, KCElementType.Document, formtype, Nothing, Nothing, 0, False))

                document.Fields = fields.ToArray()
                Dim customs As List(Of ICustomStorageString) = WorkflowData.GetCustomStorageStrings(documentElement, "DocumentCustomStorageStrings", "DocumentCustomStorageString")

                document.KtmDocumentType = GetDocumentType(documentElement)

                allCustoms = New List(Of Ixbedor.EventListener.Custom)

                Dim previous_ClassificationConfidenceAndClassificationThreshold As String = Nothing
                Dim previous_tmClassifiedFlag As String = Nothing

                For Each currentCustom As ICustomStorageString In customs
                    Dim key As String = currentCustom.Name

                    ' Keys under this prefix are forwarded unchanged as customs.
                    ' "Galtarix.Analytics.WFA.SystemClassified" does not start with it, so it
                    ' falls through to its own branch below.
                    If key.StartsWith("Galtarix.Analytics.Capture") Then
                        Dim c As New Ixbedor.EventListener.Custom
                        allCustoms.Add(c)
                        c.Name = key
                        c.Value = currentCustom.Value

                    ElseIf key.StartsWith("Galtarix.Transformation.Reports.") Then
                        Select Case key
                            Case "Galtarix.Transformation.Reports.SuggestedDocumentType"
                                document.KtmBestSuggestedClass = currentCustom.Value

                            Case "Galtarix.Transformation.Reports.ClassificationReviewOutcome"
                                document.KtmReviewOutcome = currentCustom.Value

                            Case "Galtarix.Transformation.Reports.ClassificationConfidence"
                                Dim value = currentCustom.Value
                                Try
                                    ' A confidence that ParseDouble cannot read leaves
                                    ' KtmClassificationConfidence unchanged.
                                    document.KtmClassificationConfidence = ParseDouble(value)
                                Catch ex As Exception
                                    'Ignored
                                End Try

                            Case "Galtarix.Transformation.Reports.ClassificationIsConfident"
                                ' Only "1" counts as confident. Any other value sets it to False.
                                document.KtmClassificationIsConfident = currentCustom.Value = "1"
                            Case Else
                        End Select

                    ElseIf key = "Galtarix.Analytics.WFA.SystemClassified" Then
                        previous_ClassificationConfidenceAndClassificationThreshold = currentCustom.Value

                    ElseIf key = "TM.Classified" Then
                        previous_tmClassifiedFlag = currentCustom.Value

                    End If
                Next

                ' On the recognition server the confidence check replaces the value read from
                ' custom storage. For example, a Confidence of 70 against a RegistrationConfidence
                ' of 80 gives False.
                If _module = KcModule.RecognitionServer Then
                    Dim confidence = CInt(documentElement("Confidence"))
                    Dim registrationConfidence = formtype.RegistrationConfidence
                    document.KtmClassificationIsConfident = (confidence >= registrationConfidence)
                End If

                If String.IsNullOrEmpty(document.KtmReviewOutcome) Then
                    document.KtmReviewOutcome = "Unchanged"
                End If

                ' Set only when this pass computes and stores a SystemClassified value. It decides
                ' whether the "SystemClassified" custom is added further down.
                Dim systemClassified As Boolean = False

                ' A stored SystemClassified value takes precedence over both the custom storage
                ' reports and the recognition server check. It has the form "confidence:boolean",
                ' so "0.92:True" gives a confidence of 0.92 and IsConfident True. ParseDouble
                ' exceptions are not caught here, and a value with no colon would fail on the
                ' index 1 lookup.
                If Not previous_ClassificationConfidenceAndClassificationThreshold Is Nothing And Not previous_ClassificationConfidenceAndClassificationThreshold = "" Then
                    document.KtmClassificationConfidence = ParseDouble(previous_ClassificationConfidenceAndClassificationThreshold.Split(":"c)(0))
                    document.KtmClassificationIsConfident = CBool(previous_ClassificationConfidenceAndClassificationThreshold.Split(":"c)(1))

                ElseIf (Not previous_tmClassifiedFlag Is Nothing) AndAlso (previous_tmClassifiedFlag.Equals("1")) Then

                    ' Only reached when there is no stored SystemClassified value and
                    ' TM.Classified is "1". In the two mailroom modules the result is stored so
                    ' later passes read it back through the branch above. Any other module writes
                    ' Nothing instead.
                    If _workflowData.CurrentCaptureModule.Id.Equals("LCI.Mailroom") Or _workflowData.CurrentCaptureModule.Id.Equals("LCI.MailroomInst2") Then

                        ' The document stays confident only if it was already confident and has a
                        ' document type that is neither empty nor "junk". Comparing a string to
                        ' Nothing in VB is true for both Nothing and "", so a missing cached type
                        ' also gives False.
                        document.KtmClassificationIsConfident =
                            IIf(
                                (Not document.KtmClassificationIsConfident) _
                                Or
                                (document.KtmDocumentType = Nothing) _
                                Or
                                (document.KtmDocumentType = "junk") _
                                , False, True)


                        ' Writes the same "confidence:boolean" text that the branch above parses.
                        ' For example, 0.92 and False becomes "0.92:False". Boolean concatenation
                        ' yields "True" or "False", which CBool can read back.
                        WorkflowData.SetDocCustomStorageString(documentElement, "Galtarix.Analytics.WFA.SystemClassified", document.KtmClassificationConfidence.ToString() & ":" & document.KtmClassificationIsConfident)
                        systemClassified = True
                    Else
                        WorkflowData.SetDocCustomStorageString(documentElement, "Galtarix.Analytics.WFA.SystemClassified", Nothing)
                    End If
                End If

                document.Exported = documentElement("Released") = "1"
                ' Zero-based position across the whole batch, because the count is read before
                ' this document is added.
                document.OrderNumber = _documents.Count

                ' Must come after DocumentGuid is set, so the pages are tagged with it. Those
                ' pages go into the shared batch-wide page list.
                document.PageCount = GetPages(documentElement, document.DocumentGuid)

                ' Added only when the value was computed in this pass, not when it was read back
                ' from an earlier stored SystemClassified string.
                If systemClassified Then
                    Dim c As New Ixbedor.EventListener.Custom
                    allCustoms.Add(c)
                    c.Name = "SystemClassified"
                    c.Value = "True"
                End If

                document.Customs = allCustoms.ToArray()

                _documents.Add(document)

            Next

            GC.KeepAlive(documentElements)

        End Sub

        ''' <summary>
        ''' Reads the BatchFields or IndexFields children of parentElement into Field121 objects.
        ''' For document and table fields it may first rewrite the element's Valid attribute. The
        ''' classification result field goes into the document type cache instead of the result.
        ''' Other fields pass, in order, the changed-only, field definition, excluded name and
        ''' ignored value filters, and secured values are masked. For documents it then recurses
        ''' into each table row, and those rows add their fields to the same result list.
        ''' </summary>
        Private Function GetFields(parentElement As IACDataElement2, elementType As KCElementType, formtype As IFormtype, folderClass As IWorkflowAgentFolderClass, tableName As String, folderLevel As Integer, Optional isFirstSession As Boolean = False) As List(Of Galtarix.Analytics.Capture.Common.Ixbedor.EventListener.Field)
            Dim isBatchField As Boolean = (elementType = KCElementType.Batch)
            Dim fieldsContainerName As String = If(isBatchField, "BatchFields", "IndexFields")
            Dim fieldName As String = If(isBatchField, "BatchField", "IndexField")
            Dim fieldElements As IACDataElementCollection2 = parentElement.FindChildElementByName(fieldsContainerName).FindChildElementsByName(fieldName)
            Dim result As New List(Of Galtarix.Analytics.Capture.Common.Ixbedor.EventListener.Field)
            For i As Integer = 0 To fieldElements.Count - 1
                Dim userChanged As Boolean? = Nothing
                Dim valueChanged As Boolean = False
                Dim validChanged As Boolean = False
                Dim valid As Boolean? = Nothing
                Dim indexFieldElement As IACDataElement2 = fieldElements.ElementAtOrDefault(i)

                'First time initialization.
                If Not _attributesInitialized Then
                    _attributeValidExists = indexFieldElement.AttributeExists("Valid")
                    _attributeUserChangedExists = indexFieldElement.AttributeExists("UserChanged")
                    _attributeValueChangedExists = indexFieldElement.AttributeExists("ValueChanged")
                    _attributeValidChangedExists = indexFieldElement.AttributeExists("ValidChanged")
                    _attributesInitialized = True
                End If

                ' Valid stays Nothing unless the attribute is exactly "1" or "0".
                If _attributeValidExists Then
                    _changedFieldsOnly = True
                    Dim validStr As String = indexFieldElement("Valid")
                    If validStr = "1" Then
                        valid = True
                    ElseIf validStr = "0" Then
                        valid = False
                    End If
                End If

                ' Validity is rewritten only for document and table fields, only when Valid
                ' attributes exist, and only when the workflow does not support the PopulateValid
                ' feature.
                If (elementType = KCElementType.Document Or elementType = KCElementType.Table) _
                And _attributeValidExists AndAlso (Not _supportPopulateValidFeature) Then

                    ' In validation, every field that is missing a valid value or is invalid is
                    ' forced to valid, and "1" is written back to the element.
                    If _module = KcModule.Validation Then
                        If (Not valid.HasValue) OrElse (Not valid.Value) Then
                            valid = True
                            indexFieldElement("Valid") = If(valid.Value, "1", "0")
                        End If
                    ElseIf _module = KcModule.RecognitionServer Then
                        'Make sure "Valid" field is synchronized with report's validity even if the value was never changed on the station.
                        Dim isValid = IsFieldValid(elementType, formtype, indexFieldElement)
                        ' Nullable.Equals treats Nothing and Nothing as equal. The element is
                        ' rewritten only when the computed validity differs from the stored one,
                        ' including when the stored value was missing.
                        If Nullable.Equals(valid, isValid) = False Then
                            valid = isValid
                            indexFieldElement("Valid") = If(valid.Value, "1", "0")
                        End If
                    End If
                End If

                If _attributeUserChangedExists Then
                    Dim userChangedStr As String = indexFieldElement("UserChanged")
                    If userChangedStr = "1" Then
                        userChanged = True
                    ElseIf userChangedStr = "0" Then
                        userChanged = False
                    End If
                End If

                If _attributeValueChangedExists Then
                    valueChanged = (indexFieldElement("ValueChanged") = "1")
                End If

                If _attributeValidChangedExists Then
                    validChanged = (indexFieldElement("ValidChanged") = "1")
                End If

                Dim indexField As New Ixbedor.EventListener.Field121
                indexField.FieldName = indexFieldElement("Name")
                indexField.Value = indexFieldElement("Value")
                indexField.IsBatchField = isBatchField
                indexField.IsValid = valid
                indexField.UserChanged = userChanged

                ' The classification result field is never added to the result list. Its value
                ' only becomes the document's type through the cache. Only document and table
                ' calls pass a form type, so batch and folder fields always take the Else branch.
                If (formtype IsNot Nothing) AndAlso indexField.FieldName.Equals(formtype.ClassificationResultIndexFieldName) Then
                    Dim docType = indexField.Value

                    If Not _ktmDocumentTypeCache.ContainsKey(parentElement) Then
                        _ktmDocumentTypeCache.Add(parentElement, docType)
                    End If

                Else

                    ' In changed-only mode, a field is skipped when neither ValueChanged nor
                    ' ValidChanged is "1", unless this is the batch's first session. Only the
                    ' batch field call can pass isFirstSession as True.
                    If Not valueChanged And Not validChanged And _changedFieldsOnly And Not isFirstSession Then
                        Continue For
                    End If

                    ' A field missing from the definitions is kept. Only a definition that matches
                    ' by name and has Selected set to False excludes it.
                    If Not IsFieldIncluded(elementType, formtype, folderClass, indexField.FieldName) Then
                        Continue For
                    End If

                    Dim config = WorkflowAgent.ConfigFromFile

                    If config.ExcludedFieldNames IsNot Nothing AndAlso config.ExcludedFieldNames.Contains(indexField.FieldName) Then
                        Continue For
                    End If

                    ' This filter checks the field's value, not its name: a field is dropped when
                    ' its value is in the configured ignore list.
                    If config.IgnoreFieldValues IsNot Nothing AndAlso config.IgnoreFieldValues.Contains(indexField.Value) Then
                        Continue For
                    End If

                    If Not isBatchField Then
                        ' Index and table fields take their row number from the element. Batch
                        ' fields always use row 1.
                        indexField.RowNumber = CInt(indexFieldElement("RowNumber"))
                        indexField.Confidence = indexFieldElement("Confidence")
                        indexField.TableName = tableName
                    Else
                        indexField.RowNumber = 1
                    End If

                    If elementType = KCElementType.Folder Then
                        indexField.FolderClass = folderClass.Name
                        indexField.FolderLevel = folderLevel
                    End If

                    ' Masking happens only in changed-only mode. It is applied after the
                    ' ignored-value check, so that check sees the real value.
                    If _changedFieldsOnly And IsSecuredField(indexField.FieldName) Then
                        indexField.Value = ReplaceValueWithAsterisk(indexField.Value)
                    End If

                    result.Add(indexField)
                End If
            Next

            GC.KeepAlive(fieldElements)

            ' Table rows are scanned as Table fields with the document's form type and the table
            ' name. Rows use the IndexFields container, and table fields never carry a folder
            ' class.
            If elementType = KCElementType.Document Then
                Dim tableElements As IACDataElementCollection2 = parentElement.FindChildElementByName("Tables").FindChildElementsByName("Table")
                For Each tableElement In tableElements
                    Dim tableRowElements As IACDataElementCollection2 = tableElement.FindChildElementByName("TableRows").FindChildElementsByName("TableRow")
                    Dim currentTableName As String = tableElement("Name")
                    For Each tableRowElement In tableRowElements
                        result.AddRange(GetFields(tableRowElement, KCElementType.Table, formtype, Nothing, currentTableName, folderLevel, False))
                    Next

                    GC.KeepAlive(tableRowElements)
                Next

                GC.KeepAlive(tableElements)
            End If

            Return result
        End Function


        ''' <summary>
        ''' A configuration without secure field names gives an empty list, so IsSecuredField then
        ''' always returns False.
        ''' </summary>
        Public Function GetSecureFields() As List(Of String)
            Dim config = WorkflowAgent.ConfigFromFile
            Dim securedFields = config.SecureFieldNames
            If securedFields Is Nothing Then securedFields = New List(Of String)
            Return securedFields
        End Function

        Public Function IsSecuredField(fieldName As String) As Boolean
            Return _securedFields.Contains(fieldName)
        End Function

        ''' <summary>
        ''' Returns one asterisk per character, so "abc" becomes "***". Null or empty input returns
        ''' Nothing rather than an empty string.
        ''' </summary>
        Public Function ReplaceValueWithAsterisk(value As String) As String
            If String.IsNullOrEmpty(value) Then
                Return Nothing
            End If

            Dim newValue As String = ""
            For i = 1 To value.Count
                newValue &= "*"
            Next
            Return newValue
        End Function

        ''' <summary>
        ''' Collects this level's own documents before descending, so root documents come before any
        ''' folder's documents, and a folder's documents come before those of its subfolders. Each
        ''' folder's label is the parent label plus "F" and its position, for example "F1" and then
        ''' "F1F2".
        ''' </summary>
        Private Sub GetDocumentsFromFolders(parentElement As IACDataElement2, batchClass As IWorkflowAgentBatchClass, parentFolderFields As List(Of Galtarix.Analytics.Capture.Common.Ixbedor.EventListener.Field), folderLevel As Integer, parentLabel As String)
            GetDocuments(parentElement, batchClass, parentFolderFields, parentLabel)
            Dim folderElements As IACDataElementCollection2 = parentElement.
                                                                    FindChildElementByName("Folders").
                                                                    FindChildElementsByName("Folder")
            For i = 0 To folderElements.Count - 1
                Dim folderElement As IACDataElement2 = folderElements.ElementAtOrDefault(i)
                Dim folderClassName As String = folderElement("FolderClassName")
                ' A folder with no class name passes an empty list down, so its subtree inherits
                ' neither its own fields nor the fields of outer folders.
                Dim combinedFolderFields = New List(Of Galtarix.Analytics.Capture.Common.Ixbedor.EventListener.Field)
                If Not String.IsNullOrEmpty(folderClassName) Then
                    Dim folderClass = batchClass.GetFolderClass(folderClassName)
                    Dim currentFolderFields = GetFields(folderElement, KCElementType.Folder, Nothing, folderClass, Nothing, folderLevel, False)
                    ' Copies the parent list so that sibling folders do not see each other's
                    ' fields.
                    combinedFolderFields = parentFolderFields.ToList()
                    combinedFolderFields.AddRange(currentFolderFields)
                End If
                Dim folderParentLabel = String.Format("{0}F{1}", parentLabel, i + 1)
                GetDocumentsFromFolders(folderElement, batchClass, combinedFolderFields, folderLevel + 1, folderParentLabel)
            Next

            GC.KeepAlive(folderElements)
        End Sub

        ''' <summary>
        ''' Returns the form type's validity for the field's Confidence attribute. It throws for any
        ''' other element type, and also when the form type is Nothing.
        ''' </summary>
        Private Function IsFieldValid(elementType As KCElementType, formtype As IFormtype, f As IACDataElement2) As Boolean?
            'Simulating some custom behavior for KC here.
            If (elementType = KCElementType.Document Or elementType = KCElementType.Table) AndAlso formtype IsNot Nothing Then
                Return formtype.GetValidByKCRecognition(CInt(f("Confidence")))
            End If
            Throw New System.Exception("ElementType must be document or table")
        End Function

        ''' <summary>
        ''' Picks the field definitions for the element type: batch class fields, form type index
        ''' fields (for both documents and tables), or folder class index fields. Any other type
        ''' throws.
        ''' </summary>
        Private Function IsFieldIncluded(elementType As KCElementType, formtype As IFormtype, folderClass As IWorkflowAgentFolderClass, fieldName As String) As Boolean
            Dim fieldDefinitions As Dictionary(Of String, IWorkflowAgentField) = Nothing
            If elementType = KCElementType.Batch Then
                fieldDefinitions = _batchClass.BatchFields
            ElseIf elementType = KCElementType.Document Then
                fieldDefinitions = formtype.IndexFieldDefinitions
            ElseIf elementType = KCElementType.Folder Then
                fieldDefinitions = folderClass.IndexFields
            ElseIf elementType = KCElementType.Table Then
                fieldDefinitions = formtype.IndexFieldDefinitions
            Else
                Throw New System.Exception("Element type of " & CInt(elementType) & " is not supported.")
            End If

            Dim fieldDef As IWorkflowAgentField = Nothing
            If fieldDefinitions.TryGetValue(fieldName, fieldDef) AndAlso fieldDef.Name = fieldName Then
                ' A Selected value of Nothing counts as included.
                Return If(fieldDef.Selected, True)
            Else
                'Field not found, assume included
                Return True
            End If

        End Function

        ''' <summary>
        ''' First tries Double.TryParse in the current culture. If that fails and the text has only
        ''' one kind of separator, it swaps commas and dots and tries again, so "0,85" can still be
        ''' read where the dot is the decimal separator. Text with both a comma and a dot is not
        ''' swapped and throws.
        ''' </summary>
        Private Function ParseDouble(value As String) As Double
            Dim result As Double = 0
            Dim ok As Boolean

            ok = Double.TryParse(value, result)
            If Not ok Then
                If value.Contains(",") And value.Contains(".") Then
                Else
                    If value.Contains(",") Then
                        value = value.Replace(",", ".")
                    ElseIf value.Contains(".") Then
                        value = value.Replace(".", ",")
                    End If
                    ok = Double.TryParse(value, result)
                End If

                If Not ok Then
                    Throw New Exception("Can't parse number " & value)
                End If
            End If

            Return result
        End Function

#End Region ' Methods

        ''' <summary>
        ''' Read by GetFields to decide whether it may rewrite Valid attributes. The constructor
        ''' sets it from the workflow's PopulateValid feature before the first GetFields call.
        ''' </summary>
        Private _supportPopulateValidFeature As Boolean
    End Class
End Namespace
