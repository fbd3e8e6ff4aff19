' Defines the session message and a numbered subtype for data-contract exchange. Session carries
' batch and module text, nullable timestamps, site and station values, integer counters, and
' arrays of Custom, Document and Page entries. NumberedSession adds a session number, a Boolean
' flag and three version strings. Every data-member setter compares with the stored field, stores
' the value, then calls the protected RaisePropertyChanged, which subclasses reuse so that one
' PropertyChanged event serves the whole hierarchy. The known-type lists let a payload declared as
' Session arrive as any registered subtype.
Option Strict On
Option Explicit On


Namespace Ixbedor.EventListener
    
    ''' <summary>
    ''' With these known types, a member declared as Session can receive a NumberedSession,
    ''' Session121 or Session20. The deserializer picks the type named in the XML and throws for a
    ''' type that is not reachable through these lists.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Session", [Namespace]:="http://schemas.datacontract.org/2004/07/PADService"),  _
     System.SerializableAttribute(),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Session20)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Session121)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(NumberedSession))>  _
    Public Class Session
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Worked case: a Session read from XML written for a Session20 keeps the subtype's extra
        ''' elements here and writes them out again when re-serialized as a Session.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' As in the other contracts, OptionalField covers field-based formats: a stream missing
        ''' this field loads with Nothing rather than failing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BatchClassNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BatchCreatedField As Integer
        
        ''' <summary>
        ''' A nullable date separates a missing timestamp (Nothing, written as a nil element) from a
        ''' real one. BatchCreated, an Integer, has no such state and reads back as 0 when absent.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BatchCreationDateTimeField As System.Nullable(Of Date)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BatchGuidField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BatchNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BatchReferenceIdField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CustomsField() As Custom
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DocumentCountField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DocumentsField() As Document
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EndTimeField As System.Nullable(Of Date)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ErrorMessageField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ExternalBatchIdField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IpAddressField As String
        
        ''' <summary>
        ''' IsRemoteSite is carried as text, not as a Boolean, so the class neither parses nor
        ''' restricts its content.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IsRemoteSiteField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MachineNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ModuleNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ModuleUniqueIdField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NextQueueField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NextStateField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OperatorField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PageCountField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PagesField() As Page
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PriorityField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SiteIdField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SiteNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StartTimeField As System.Nullable(Of Date)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StationIdField As String
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Members are written in ordinal alphabetical order of property name, BatchClassName first
        ''' and StationId last. Derived types append their own members after all of these.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property BatchClassName() As String
            Get
                Return Me.BatchClassNameField
            End Get
            Set
                ' Each string setter compares by reference, so the same batch class name read
                ' twice from a stream gives two instances and raises BatchClassName both times.
                If (Object.ReferenceEquals(Me.BatchClassNameField, value) <> true) Then
                    Me.BatchClassNameField = value
                    Me.RaisePropertyChanged("BatchClassName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property BatchCreated() As Integer
            Get
                Return Me.BatchCreatedField
            End Get
            Set
                ' BatchCreated is compared by value, unlike the nullable BatchCreationDateTime
                ' below, so setting 0 on a new session raises nothing.
                If (Me.BatchCreatedField.Equals(value) <> true) Then
                    Me.BatchCreatedField = value
                    Me.RaisePropertyChanged("BatchCreated")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property BatchCreationDateTime() As System.Nullable(Of Date)
            Get
                Return Me.BatchCreationDateTimeField
            End Get
            Set
                ' Nullable(Of Date).Equals treats two Nothing values as equal and otherwise
                ' compares the dates. Date equality looks only at ticks, so replacing a Utc value
                ' with a Local value of the same ticks raises nothing and keeps the old Kind.
                If (Me.BatchCreationDateTimeField.Equals(value) <> true) Then
                    Me.BatchCreationDateTimeField = value
                    Me.RaisePropertyChanged("BatchCreationDateTime")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property BatchGuid() As String
            Get
                Return Me.BatchGuidField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BatchGuidField, value) <> true) Then
                    Me.BatchGuidField = value
                    Me.RaisePropertyChanged("BatchGuid")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property BatchName() As String
            Get
                Return Me.BatchNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BatchNameField, value) <> true) Then
                    Me.BatchNameField = value
                    Me.RaisePropertyChanged("BatchName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property BatchReferenceId() As String
            Get
                Return Me.BatchReferenceIdField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BatchReferenceIdField, value) <> true) Then
                    Me.BatchReferenceIdField = value
                    Me.RaisePropertyChanged("BatchReferenceId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Customs() As Custom()
            Get
                Return Me.CustomsField
            End Get
            Set
                ' Session and Document share the Custom contract, so any change to Custom alters
                ' both payloads.
                If (Object.ReferenceEquals(Me.CustomsField, value) <> true) Then
                    Me.CustomsField = value
                    Me.RaisePropertyChanged("Customs")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DocumentCount() As Integer
            Get
                Return Me.DocumentCountField
            End Get
            Set
                ' DocumentCount and Documents are separate members, and setting one never changes
                ' the other. A count of 5 may therefore accompany a two-element array or Nothing.
                If (Me.DocumentCountField.Equals(value) <> true) Then
                    Me.DocumentCountField = value
                    Me.RaisePropertyChanged("DocumentCount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Documents() As Document()
            Get
                Return Me.DocumentsField
            End Get
            Set
                ' Replacing Documents raises a single notification for the array. PropertyChanged
                ' events raised by the Document objects themselves are not forwarded through this
                ' session.
                If (Object.ReferenceEquals(Me.DocumentsField, value) <> true) Then
                    Me.DocumentsField = value
                    Me.RaisePropertyChanged("Documents")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property EndTime() As System.Nullable(Of Date)
            Get
                Return Me.EndTimeField
            End Get
            Set
                ' The setter checks only whether the value differs, so an EndTime earlier than
                ' StartTime, or an EndTime with no StartTime, is accepted.
                If (Me.EndTimeField.Equals(value) <> true) Then
                    Me.EndTimeField = value
                    Me.RaisePropertyChanged("EndTime")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ErrorMessage() As String
            Get
                Return Me.ErrorMessageField
            End Get
            Set
                ' ErrorMessage is stored text only. Setting it leaves every other member, such as
                ' NextState or EndTime, untouched.
                If (Object.ReferenceEquals(Me.ErrorMessageField, value) <> true) Then
                    Me.ErrorMessageField = value
                    Me.RaisePropertyChanged("ErrorMessage")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ExternalBatchId() As String
            Get
                Return Me.ExternalBatchIdField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ExternalBatchIdField, value) <> true) Then
                    Me.ExternalBatchIdField = value
                    Me.RaisePropertyChanged("ExternalBatchId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property IpAddress() As String
            Get
                Return Me.IpAddressField
            End Get
            Set
                If (Object.ReferenceEquals(Me.IpAddressField, value) <> true) Then
                    Me.IpAddressField = value
                    Me.RaisePropertyChanged("IpAddress")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property IsRemoteSite() As String
            Get
                Return Me.IsRemoteSiteField
            End Get
            Set
                If (Object.ReferenceEquals(Me.IsRemoteSiteField, value) <> true) Then
                    Me.IsRemoteSiteField = value
                    Me.RaisePropertyChanged("IsRemoteSite")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property MachineName() As String
            Get
                Return Me.MachineNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.MachineNameField, value) <> true) Then
                    Me.MachineNameField = value
                    Me.RaisePropertyChanged("MachineName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ModuleName() As String
            Get
                Return Me.ModuleNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ModuleNameField, value) <> true) Then
                    Me.ModuleNameField = value
                    Me.RaisePropertyChanged("ModuleName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ModuleUniqueId() As String
            Get
                Return Me.ModuleUniqueIdField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ModuleUniqueIdField, value) <> true) Then
                    Me.ModuleUniqueIdField = value
                    Me.RaisePropertyChanged("ModuleUniqueId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property NextQueue() As String
            Get
                Return Me.NextQueueField
            End Get
            Set
                If (Object.ReferenceEquals(Me.NextQueueField, value) <> true) Then
                    Me.NextQueueField = value
                    Me.RaisePropertyChanged("NextQueue")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property NextState() As String
            Get
                Return Me.NextStateField
            End Get
            Set
                If (Object.ReferenceEquals(Me.NextStateField, value) <> true) Then
                    Me.NextStateField = value
                    Me.RaisePropertyChanged("NextState")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Operator is a Visual Basic keyword, so the property name is bracketed. The brackets are
        ''' not part of the name, and the element is written as Operator.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property [Operator]() As String
            Get
                Return Me.OperatorField
            End Get
            Set
                If (Object.ReferenceEquals(Me.OperatorField, value) <> true) Then
                    Me.OperatorField = value
                    ' The literal passed to RaisePropertyChanged is the only link to the property
                    ' name. Renaming a property without changing its literal leaves bindings on
                    ' the new name without updates.
                    Me.RaisePropertyChanged("Operator")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PageCount() As Integer
            Get
                Return Me.PageCountField
            End Get
            Set
                ' PageCount is independent of the Pages array and of the PageCount values on the
                ' individual documents.
                If (Me.PageCountField.Equals(value) <> true) Then
                    Me.PageCountField = value
                    Me.RaisePropertyChanged("PageCount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Pages() As Page()
            Get
                Return Me.PagesField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PagesField, value) <> true) Then
                    Me.PagesField = value
                    Me.RaisePropertyChanged("Pages")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Priority() As String
            Get
                Return Me.PriorityField
            End Get
            Set
                ' Priority is text compared only by reference, so any meaning or ordering of
                ' priorities is left to whoever reads the string.
                If (Object.ReferenceEquals(Me.PriorityField, value) <> true) Then
                    Me.PriorityField = value
                    Me.RaisePropertyChanged("Priority")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SiteId() As Integer
            Get
                Return Me.SiteIdField
            End Get
            Set
                ' SiteId and SiteName are stored separately, and nothing here checks that they
                ' describe the same site.
                If (Me.SiteIdField.Equals(value) <> true) Then
                    Me.SiteIdField = value
                    Me.RaisePropertyChanged("SiteId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SiteName() As String
            Get
                Return Me.SiteNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.SiteNameField, value) <> true) Then
                    Me.SiteNameField = value
                    Me.RaisePropertyChanged("SiteName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property StartTime() As System.Nullable(Of Date)
            Get
                Return Me.StartTimeField
            End Get
            Set
                ' StartTime uses the same nullable comparison as BatchCreationDateTime. Going from
                ' Nothing to a date raises the event, and assigning Nothing back raises it again.
                If (Me.StartTimeField.Equals(value) <> true) Then
                    Me.StartTimeField = value
                    Me.RaisePropertyChanged("StartTime")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property StationId() As String
            Get
                Return Me.StationIdField
            End Get
            Set
                If (Object.ReferenceEquals(Me.StationIdField, value) <> true) Then
                    Me.StationIdField = value
                    Me.RaisePropertyChanged("StationId")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' This single event serves Session and every subclass, so a subscriber attached to a
        ''' Session20 hears changes to base and derived members alike.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' This method is Protected because Visual Basic lets only the declaring class raise an
        ''' event, and NumberedSession, Session121 and Session20 raise it through here. The sender
        ''' is the runtime object, for example a Session20.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Listing Session121 and Session20 lets a member declared as NumberedSession receive either
    ''' type. The explicit contract name keeps the XML name independent of the class name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="NumberedSession", [Namespace]:="http://schemas.datacontract.org/2004/07/PADService"),  _
     System.SerializableAttribute(),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Session121)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Session20))>  _
    Public Class NumberedSession
        Inherits Session
        
        ''' <summary>
        ''' These members are written after all Session members, in the order ChangedFieldsOnly,
        ''' KCVersion, KTMVersion, SessionNumber, WFAVersion.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ChangedFieldsOnlyField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KCVersionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KTMVersionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SessionNumberField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private WFAVersionField As String
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ChangedFieldsOnly() As Boolean
            Get
                Return Me.ChangedFieldsOnlyField
            End Get
            Set
                ' ChangedFieldsOnly is False both on a new object and when the XML omits it. This
                ' class stores the flag but never reads it.
                If (Me.ChangedFieldsOnlyField.Equals(value) <> true) Then
                    Me.ChangedFieldsOnlyField = value
                    Me.RaisePropertyChanged("ChangedFieldsOnly")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property KCVersion() As String
            Get
                Return Me.KCVersionField
            End Get
            Set
                ' Version strings are stored as given, and nothing here parses or compares them as
                ' versions.
                If (Object.ReferenceEquals(Me.KCVersionField, value) <> true) Then
                    Me.KCVersionField = value
                    Me.RaisePropertyChanged("KCVersion")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property KTMVersion() As String
            Get
                Return Me.KTMVersionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.KTMVersionField, value) <> true) Then
                    Me.KTMVersionField = value
                    Me.RaisePropertyChanged("KTMVersion")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SessionNumber() As Integer
            Get
                Return Me.SessionNumberField
            End Get
            Set
                ' SessionNumber has no range or uniqueness check. Two sessions may carry the same
                ' number, and 0 is both the default and a storable value.
                If (Me.SessionNumberField.Equals(value) <> true) Then
                    Me.SessionNumberField = value
                    Me.RaisePropertyChanged("SessionNumber")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property WFAVersion() As String
            Get
                Return Me.WFAVersionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.WFAVersionField, value) <> true) Then
                    Me.WFAVersionField = value
                    Me.RaisePropertyChanged("WFAVersion")
                End If
            End Set
        End Property
    End Class
End Namespace
