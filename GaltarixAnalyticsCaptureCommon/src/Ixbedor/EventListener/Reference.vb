Namespace Ixbedor.EventListener

    ''' <summary>
    ''' Page data contract in the PADService namespace. The KnownType entry lets a Page20 be sent or
    ''' received wherever a Page is declared.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Runtime.Serialization.DataContractAttribute(Name:="Page", [Namespace]:="http://schemas.datacontract.org/2004/07/PADService"), _
     System.SerializableAttribute(), _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Page20))> _
    Public Class Page
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Holds members this side does not know, so they survive a round trip through
        ''' DataContractSerializer. It is excluded from binary serialization.
        ''' </summary>
        <System.NonSerializedAttribute()> _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' OptionalField lets binary deserialization accept payloads that lack this member, leaving
        ''' the default value.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private DocumentGuidField As String

        ''' <summary>
        ''' Absent from a payload, this field stays Nothing, so a missing image file and an explicit
        ''' null look the same to callers.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private ImageFileField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private NoteField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private PageIdField As String

        ''' <summary>
        ''' A missing Rejected member leaves the default False, so a page that was never marked
        ''' cannot be told apart from one explicitly not rejected.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private RejectedField As Boolean

        ''' <summary>
        ''' DataContractSerializer fills this on read with any members it cannot map and writes them
        ''' back on write. Setting it to Nothing drops those unknown members from the next send.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                ' Returns the stored object itself, which the serializer reads when it writes the
                ' unknown members back out.
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' DataMember without a Name uses the property name as the element name, so renaming the
        ''' property changes the wire contract. With no Order set, DataContractSerializer writes
        ''' members alphabetically, with base type members before derived ones.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property DocumentGuid() As String
            Get
                Return Me.DocumentGuidField
            End Get
            Set(ByVal value As String)
                ' Compares references, so an equal but separate string instance still replaces the
                ' value and raises PropertyChanged. Assigning the same instance raises nothing.
                If (Object.ReferenceEquals(Me.DocumentGuidField, value) <> True) Then
                    Me.DocumentGuidField = value
                    ' The field is assigned before the event is raised, so a handler that reads
                    ' DocumentGuid sees the new value.
                    Me.RaisePropertyChanged("DocumentGuid")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property ImageFile() As String
            Get
                Return Me.ImageFileField
            End Get
            Set(ByVal value As String)
                ' Passing Nothing when the field already holds Nothing counts as the same
                ' reference, so nothing is raised.
                If (Object.ReferenceEquals(Me.ImageFileField, value) <> True) Then
                    Me.ImageFileField = value
                    Me.RaisePropertyChanged("ImageFile")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property Note() As String
            Get
                Return Me.NoteField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.NoteField, value) <> True) Then
                    Me.NoteField = value
                    Me.RaisePropertyChanged("Note")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property PageId() As String
            Get
                Return Me.PageIdField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.PageIdField, value) <> True) Then
                    Me.PageIdField = value
                    Me.RaisePropertyChanged("PageId")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property Rejected() As Boolean
            Get
                Return Me.RejectedField
            End Get
            Set(ByVal value As Boolean)
                ' Value types compare by value, so setting the same Boolean raises no event.
                If (Me.RejectedField.Equals(value) <> True) Then
                    Me.RejectedField = value
                    Me.RaisePropertyChanged("Rejected")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Raised by every setter after the field changes. The property name is passed as a plain
        ''' string and must match the property.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected so derived contracts such as Page20 raise the same event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' In VB, RaiseEvent with no subscribers does nothing, so no null check is needed.
            ' Handlers run synchronously on the setter's thread. An exception from a handler
            ' leaves the setter after the field has already changed.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Extends Document with an optional processing time. Null means no value was supplied.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Runtime.Serialization.DataContractAttribute(Name:="Document20", [Namespace]:="http://schemas.datacontract.org/2004/07/PADService"), _
     System.SerializableAttribute()> _
    Public Class Document20
        Inherits Document

        ''' <summary>
        ''' Absent in a payload, this stays null rather than 0, so a missing time is kept apart from
        ''' a zero time.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private ProcessingTimeField As System.Nullable(Of Integer)

        ''' <summary>
        ''' With the default EmitDefaultValue, a null value is still written as a nil element rather
        ''' than omitted.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property ProcessingTime() As System.Nullable(Of Integer)
            Get
                Return Me.ProcessingTimeField
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                ' CObj of a null Nullable is Nothing, and Nullable.Equals(Nothing) is True when no
                ' value is held. So null to null raises nothing, while null to a number raises the
                ' event.
                If (Me.ProcessingTimeField.Equals(CObj(value)) <> True) Then
                    Me.ProcessingTimeField = value
                    ' The field is assigned first, and RaisePropertyChanged is inherited from
                    ' Document, so subscribers on a Document20 get this event through the base
                    ' class's PropertyChanged.
                    Me.RaisePropertyChanged("ProcessingTime")
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Base of the chain Field, ValidatedField, Field121. Both derived types are listed as known
    ''' types, so either can travel where Field is declared.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Runtime.Serialization.DataContractAttribute(Name:="Field", [Namespace]:="http://schemas.datacontract.org/2004/07/PADService"), _
     System.SerializableAttribute(), _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Field121)), _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ValidatedField))> _
    Public Class Field
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Plays the same role as Page's extension data: unknown members of a Field, ValidatedField
        ''' or Field121 payload are held here for the round trip.
        ''' </summary>
        <System.NonSerializedAttribute()> _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' Confidence travels as text, so any numeric use needs parsing by the caller, and it is
        ''' Nothing when absent.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private ConfidenceField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private FieldNameField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private FolderClassField As String

        ''' <summary>
        ''' FolderLevel and RowNumber default to 0, and IsBatchField to False, when absent, so 0
        ''' cannot be told apart from a missing value.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private FolderLevelField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private IsBatchFieldField As Boolean

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private RowNumberField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private TableNameField As String

        ''' <summary>
        ''' Holds the field's text value. Like the other string members, it is Nothing when the
        ''' member is missing from the payload.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private ValueField As String

        ''' <summary>
        ''' Shared by the whole Field chain, so derived types keep unknown members without declaring
        ''' their own storage.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property Confidence() As String
            Get
                Return Me.ConfidenceField
            End Get
            Set(ByVal value As String)
                ' The string comparison is by reference, as in Page. Two separately built strings
                ' with the same text still raise Confidence.
                If (Object.ReferenceEquals(Me.ConfidenceField, value) <> True) Then
                    Me.ConfidenceField = value
                    Me.RaisePropertyChanged("Confidence")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property FieldName() As String
            Get
                Return Me.FieldNameField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.FieldNameField, value) <> True) Then
                    Me.FieldNameField = value
                    Me.RaisePropertyChanged("FieldName")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property FolderClass() As String
            Get
                Return Me.FolderClassField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.FolderClassField, value) <> True) Then
                    Me.FolderClassField = value
                    Me.RaisePropertyChanged("FolderClass")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property FolderLevel() As Integer
            Get
                Return Me.FolderLevelField
            End Get
            Set(ByVal value As Integer)
                ' Integer.Equals compares by value. For example, setting FolderLevel from 0 to 0
                ' raises nothing, while 0 to 2 stores 2 and raises FolderLevel.
                If (Me.FolderLevelField.Equals(value) <> True) Then
                    Me.FolderLevelField = value
                    Me.RaisePropertyChanged("FolderLevel")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property IsBatchField() As Boolean
            Get
                Return Me.IsBatchFieldField
            End Get
            Set(ByVal value As Boolean)
                If (Me.IsBatchFieldField.Equals(value) <> True) Then
                    Me.IsBatchFieldField = value
                    Me.RaisePropertyChanged("IsBatchField")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property RowNumber() As Integer
            Get
                Return Me.RowNumberField
            End Get
            Set(ByVal value As Integer)
                If (Me.RowNumberField.Equals(value) <> True) Then
                    Me.RowNumberField = value
                    Me.RaisePropertyChanged("RowNumber")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property TableName() As String
            Get
                Return Me.TableNameField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.TableNameField, value) <> True) Then
                    Me.TableNameField = value
                    Me.RaisePropertyChanged("TableName")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property Value() As String
            Get
                Return Me.ValueField
            End Get
            Set(ByVal value As String)
                ' Inside this setter, value names the parameter, not the Value property. VB names
                ' are case-insensitive and the parameter hides the member, so reaching the
                ' property here would need Me.Value.
                If (Object.ReferenceEquals(Me.ValueField, value) <> True) Then
                    Me.ValueField = value
                    Me.RaisePropertyChanged("Value")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Declared separately from Page's event. Field, ValidatedField and Field121 all raise
        ''' through this one declaration.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected so ValidatedField and Field121 can raise this event from their own setters.
        ''' The name passed is the only thing that tells handlers which property changed.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Lists Field121 again so that type is also accepted where a ValidatedField is declared.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Runtime.Serialization.DataContractAttribute(Name:="ValidatedField", [Namespace]:="http://schemas.datacontract.org/2004/07/PADService"), _
     System.SerializableAttribute(), _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Field121))> _
    Public Class ValidatedField
        Inherits Field

        ''' <summary>
        ''' Null means validity was not reported, which is distinct from False.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private IsValidField As System.Nullable(Of Boolean)

        ''' <summary>
        ''' IsValid is only on ValidatedField and Field121. A plain Field received from the service
        ''' has no such member to read.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property IsValid() As System.Nullable(Of Boolean)
            Get
                Return Me.IsValidField
            End Get
            Set(ByVal value As System.Nullable(Of Boolean))
                ' CObj boxes a held value as a Boolean and a null as Nothing. Traced cases: False
                ' to False raises nothing, null to False raises IsValid, and True to null also
                ' raises, since a held True is not equal to Nothing.
                If (Me.IsValidField.Equals(CObj(value)) <> True) Then
                    Me.IsValidField = value
                    Me.RaisePropertyChanged("IsValid")
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Deepest type in the Field chain. It has Field's members, IsValid from ValidatedField and its
    ''' own UserChanged. Field and ValidatedField both list it as a known type, so it is accepted
    ''' where either is declared.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Runtime.Serialization.DataContractAttribute(Name:="Field121", [Namespace]:="http://schemas.datacontract.org/2004/07/PADService"), _
     System.SerializableAttribute()> _
    Public Class Field121
        Inherits ValidatedField

        ''' <summary>
        ''' Same three states as IsValid: null, True or False.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private UserChangedField As System.Nullable(Of Boolean)

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property UserChanged() As System.Nullable(Of Boolean)
            Get
                Return Me.UserChangedField
            End Get
            Set(ByVal value As System.Nullable(Of Boolean))
                ' Uses the same boxed Nullable comparison as IsValid, so only an actual change
                ' among null, True and False raises UserChanged.
                If (Me.UserChangedField.Equals(CObj(value)) <> True) Then
                    Me.UserChangedField = value
                    Me.RaisePropertyChanged("UserChanged")
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Derived page contract, accepted wherever Page is declared through the KnownType on Page.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Runtime.Serialization.DataContractAttribute(Name:="Page20", [Namespace]:="http://schemas.datacontract.org/2004/07/PADService"), _
     System.SerializableAttribute()> _
    Public Class Page20
        Inherits Page

        ''' <summary>
        ''' Kept apart from the inherited PageId and DocumentGuid. All three are serialized as
        ''' separate members of a Page20.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private PageGUIDField As String

        ''' <summary>
        ''' Serialized under the exact name QC_LaterDigitalSignature, underscore included, because
        ''' the DataMember below sets no Name.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private QC_LaterDigitalSignatureField As String

        ''' <summary>
        ''' XML element names are case-sensitive, so the casing PageGUID must match the service. It
        ''' differs from the casing of DocumentGuid on the base type.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property PageGUID() As String
            Get
                Return Me.PageGUIDField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.PageGUIDField, value) <> True) Then
                    Me.PageGUIDField = value
                    Me.RaisePropertyChanged("PageGUID")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property QC_LaterDigitalSignature() As String
            Get
                Return Me.QC_LaterDigitalSignatureField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.QC_LaterDigitalSignatureField, value) <> True) Then
                    Me.QC_LaterDigitalSignatureField = value
                    Me.RaisePropertyChanged("QC_LaterDigitalSignature")
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' WCF client for IPADService. Each call forwards to Channel, which ClientBase opens on first
    ''' use. The parameterless constructor needs exactly one configured endpoint for the contract.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class PADServiceClient
        Inherits System.ServiceModel.ClientBase(Of IPADService)
        Implements IPADService

        ''' <summary>
        ''' Constructing the client reads configuration but contacts no server. The first operation
        ''' call opens the channel.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The name must match the name of a client endpoint configured for IPADService, or
        ''' ClientBase throws at construction.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' The given address overrides the one in the named endpoint configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Unlike the string overload, an EndpointAddress can also carry identity and headers
        ''' alongside the URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Binding and address come entirely from code, so this overload needs no endpoint in the
        ''' configuration file.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Credentials travel as ordinary parameters in each call rather than through the binding.
        ''' </summary>
        Public Sub OnPublish(ByVal login As String, ByVal password As String, ByVal p As Publish) Implements IPADService.OnPublish
            ' A service fault surfaces here as a FaultException or CommunicationException. After a
            ' communication failure the client is faulted and must be aborted rather than closed,
            ' then replaced for further calls.
            MyBase.Channel.OnPublish(login, password, p)
        End Sub

        Public Sub SendSession(ByVal login As String, ByVal password As String, ByVal session As Session) Implements IPADService.SendSession
            MyBase.Channel.SendSession(login, password, session)
        End Sub

        Public Sub SendSessionEx(ByVal login As String, ByVal password As String, ByVal session As Session, ByVal version As String) Implements IPADService.SendSessionEx
            ' Same call as SendSession, plus a version string passed through unchanged as a fourth
            ' parameter.
            MyBase.Channel.SendSessionEx(login, password, session, version)
        End Sub

        Public Function Check(ByVal login As String, ByVal password As String) As String Implements IPADService.Check
            ' A blocking call that returns whatever string the service sends back. The client adds
            ' no interpretation.
            Return MyBase.Channel.Check(login, password)
        End Function

        ''' <summary>
        ''' The only operation here that takes no credentials.
        ''' </summary>
        Public Function GetSecureFields() As String() Implements IPADService.GetSecureFields
            ' A nil array from the service reaches the caller as Nothing, so callers that iterate
            ' the result need a null check.
            Return MyBase.Channel.GetSecureFields()
        End Function
    End Class

End Namespace
