' Extends NumberedSession in two further steps: Session121 adds an array of Field121 entries and a
' state string, and Session20 adds a Guid. Each level reuses the inherited RaisePropertyChanged,
' so one PropertyChanged event covers every member, and the serializer writes base members before
' each subclass's own.
Option Strict On
Option Explicit On

Namespace Ixbedor.EventListener
    
    ''' <summary>
    ''' Registering Session20 lets a member declared as Session121 receive a Session20 payload.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Session121", [Namespace]:="http://schemas.datacontract.org/2004/07/PADService"),  _
     System.SerializableAttribute(),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Session20))>  _
    Public Class Session121
        Inherits NumberedSession
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BatchFieldsField() As Field121
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CurrentStateField As String
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property BatchFields() As Field121()
            Get
                Return Me.BatchFieldsField
            End Get
            Set
                ' As with the other arrays, only assigning a different array raises BatchFields.
                ' Editing elements in place stays silent.
                If (Object.ReferenceEquals(Me.BatchFieldsField, value) <> true) Then
                    Me.BatchFieldsField = value
                    Me.RaisePropertyChanged("BatchFields")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CurrentState() As String
            Get
                Return Me.CurrentStateField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CurrentStateField, value) <> true) Then
                    Me.CurrentStateField = value
                    Me.RaisePropertyChanged("CurrentState")
                End If
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Session20 carries every member of Session, NumberedSession and Session121, plus PublishGuid,
    ''' which is written last.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Session20", [Namespace]:="http://schemas.datacontract.org/2004/07/PADService"),  _
     System.SerializableAttribute()>  _
    Public Class Session20
        Inherits Session121
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PublishGuidField As System.Guid
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PublishGuid() As System.Guid
            Get
                Return Me.PublishGuidField
            End Get
            Set
                ' Guid compares by value and defaults to Guid.Empty. On a new object, assigning
                ' Guid.Empty raises nothing, and a payload without PublishGuid reads back as
                ' Guid.Empty rather than as a missing value.
                If (Me.PublishGuidField.Equals(value) <> true) Then
                    Me.PublishGuidField = value
                    Me.RaisePropertyChanged("PublishGuid")
                End If
            End Set
        End Property
    End Class
End Namespace
