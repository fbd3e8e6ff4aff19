' Describes one document inside a session payload: string identifiers, several Ktm-prefixed
' values, Boolean flags, integer counters, and nested arrays of Custom and Field entries. Every
' public property except ExtensionData is a data member. Its setter stores the value only when it
' differs from the current one and then raises PropertyChanged with that property's own name.
' Reference types are compared by identity and value types by Equals, and this choice decides when
' listeners hear about a change. Session holds an array of these, so each document travels inside
' that payload.
Option Strict On
Option Explicit On


Namespace Ixbedor.EventListener

    ''' <summary>
    ''' Registering Document20 as a known type lets the deserializer accept it wherever a Document
    ''' is declared, such as the Documents array of Session, when the XML names that type. Otherwise
    ''' such a payload throws during deserialization.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Document", [Namespace]:="http://schemas.datacontract.org/2004/07/PADService"),  _
     System.SerializableAttribute(),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Document20))>  _
    Public Class Document
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets field-based deserialization of streams that lack this field succeed
        ''' and leave it at its default, here Nothing. The same holds for each field below.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CustomsField() As Custom
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DocClassField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DocNumberField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DocumentGuidField As String
        
        ''' <summary>
        ''' Boolean and numeric members have no unset state. A document whose XML omits Exported
        ''' reads back as False, the same as an explicit False.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ExportedField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FieldsField() As Field
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FormTypeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KtmBestSuggestedClassField As String
        
        ''' <summary>
        ''' The setter applies no range check, so negative values, values above one and NaN are
        ''' stored as given.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KtmClassificationConfidenceField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KtmClassificationIsConfidentField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KtmDocumentTypeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KtmReviewOutcomeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LabelField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NoteField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OrderNumberField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PageCountField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RejectedField As Boolean
        
        ''' <summary>
        ''' Unlike the data members, this setter raises no PropertyChanged. The serializer fills it
        ''' during deserialization.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' No Order or Name is given. The element name is therefore the property name, and members
        ''' of this type are written alphabetically, Customs first and Rejected last. Renaming a
        ''' property changes both its element name and its position.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Customs() As Custom()
            Get
                Return Me.CustomsField
            End Get
            Set
                ' Arrays are compared by reference. Assigning a new array with identical contents
                ' still raises Customs, while changing an element of the current array in place
                ' raises nothing.
                If (Object.ReferenceEquals(Me.CustomsField, value) <> true) Then
                    Me.CustomsField = value
                    Me.RaisePropertyChanged("Customs")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DocClass() As String
            Get
                Return Me.DocClassField
            End Get
            Set
                ' Worked case: assigning the literal "A" twice reuses the same interned instance,
                ' so the second call raises nothing. Assigning a runtime-built string that also
                ' reads "A" is a different instance and raises DocClass again.
                If (Object.ReferenceEquals(Me.DocClassField, value) <> true) Then
                    Me.DocClassField = value
                    Me.RaisePropertyChanged("DocClass")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DocNumber() As String
            Get
                Return Me.DocNumberField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DocNumberField, value) <> true) Then
                    Me.DocNumberField = value
                    Me.RaisePropertyChanged("DocNumber")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DocumentGuid() As String
            Get
                Return Me.DocumentGuidField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DocumentGuidField, value) <> true) Then
                    Me.DocumentGuidField = value
                    Me.RaisePropertyChanged("DocumentGuid")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Exported() As Boolean
            Get
                Return Me.ExportedField
            End Get
            Set
                ' Boolean.Equals compares values, so only a real flip raises Exported. On a new
                ' object, setting False raises nothing.
                If (Me.ExportedField.Equals(value) <> true) Then
                    Me.ExportedField = value
                    Me.RaisePropertyChanged("Exported")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Fields() As Field()
            Get
                Return Me.FieldsField
            End Get
            Set
                If (Object.ReferenceEquals(Me.FieldsField, value) <> true) Then
                    Me.FieldsField = value
                    Me.RaisePropertyChanged("Fields")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property FormType() As String
            Get
                Return Me.FormTypeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.FormTypeField, value) <> true) Then
                    Me.FormTypeField = value
                    Me.RaisePropertyChanged("FormType")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property KtmBestSuggestedClass() As String
            Get
                Return Me.KtmBestSuggestedClassField
            End Get
            Set
                If (Object.ReferenceEquals(Me.KtmBestSuggestedClassField, value) <> true) Then
                    Me.KtmBestSuggestedClassField = value
                    Me.RaisePropertyChanged("KtmBestSuggestedClass")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property KtmClassificationConfidence() As Double
            Get
                Return Me.KtmClassificationConfidenceField
            End Get
            Set
                ' Double.Equals, unlike the = operator, treats NaN as equal to NaN, so storing NaN
                ' a second time raises nothing. It also treats 0.0 and -0.0 as equal, so switching
                ' between them is silent and the stored sign stays as it was.
                If (Me.KtmClassificationConfidenceField.Equals(value) <> true) Then
                    Me.KtmClassificationConfidenceField = value
                    Me.RaisePropertyChanged("KtmClassificationConfidence")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property KtmClassificationIsConfident() As Boolean
            Get
                Return Me.KtmClassificationIsConfidentField
            End Get
            Set
                If (Me.KtmClassificationIsConfidentField.Equals(value) <> true) Then
                    Me.KtmClassificationIsConfidentField = value
                    Me.RaisePropertyChanged("KtmClassificationIsConfident")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property KtmDocumentType() As String
            Get
                Return Me.KtmDocumentTypeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.KtmDocumentTypeField, value) <> true) Then
                    Me.KtmDocumentTypeField = value
                    Me.RaisePropertyChanged("KtmDocumentType")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property KtmReviewOutcome() As String
            Get
                Return Me.KtmReviewOutcomeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.KtmReviewOutcomeField, value) <> true) Then
                    Me.KtmReviewOutcomeField = value
                    Me.RaisePropertyChanged("KtmReviewOutcome")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Label() As String
            Get
                Return Me.LabelField
            End Get
            Set
                If (Object.ReferenceEquals(Me.LabelField, value) <> true) Then
                    Me.LabelField = value
                    Me.RaisePropertyChanged("Label")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Note() As String
            Get
                Return Me.NoteField
            End Get
            Set
                If (Object.ReferenceEquals(Me.NoteField, value) <> true) Then
                    Me.NoteField = value
                    Me.RaisePropertyChanged("Note")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property OrderNumber() As Integer
            Get
                Return Me.OrderNumberField
            End Get
            Set
                ' On a fresh document OrderNumber is 0. Assigning 0 raises nothing, assigning 3
                ' raises once, and assigning 3 again raises nothing.
                If (Me.OrderNumberField.Equals(value) <> true) Then
                    Me.OrderNumberField = value
                    Me.RaisePropertyChanged("OrderNumber")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PageCount() As Integer
            Get
                Return Me.PageCountField
            End Get
            Set
                ' PageCount is not derived from or checked against any other member here, so any
                ' Integer, including a negative one, is stored as given.
                If (Me.PageCountField.Equals(value) <> true) Then
                    Me.PageCountField = value
                    Me.RaisePropertyChanged("PageCount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Rejected() As Boolean
            Get
                Return Me.RejectedField
            End Get
            Set
                ' Rejected and Exported are separate flags, and nothing in this class keeps them
                ' exclusive, so both may be True at once.
                If (Me.RejectedField.Equals(value) <> true) Then
                    Me.RejectedField = value
                    Me.RaisePropertyChanged("Rejected")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The event is raised only from RaisePropertyChanged and only after the backing field
        ''' holds the new value, so a handler reading the property sees the update.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached, so setters run fine while the
        ''' deserializer fills a new object. Handlers run synchronously on the setter's thread, and
        ''' an exception from one leaves the setter after the field has already changed.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
