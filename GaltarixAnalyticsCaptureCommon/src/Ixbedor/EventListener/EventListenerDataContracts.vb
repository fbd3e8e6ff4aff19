' Defines the data contracts for a publish message in the contract namespace named on each type: a
' batch class name, an array of DocumentClass items and a Guid, in three versions that each add
' members. Publish2002 inherits Publish and Publish2100 inherits Publish2002, and the KnownType
' attributes let a value declared as a base type carry a later version through the data contract
' serializer. Every setter raises PropertyChanged through the protected RaisePropertyChanged only
' when its check finds a change. Publish and DocumentClass keep unmapped incoming members in
' ExtensionData so they survive a read-then-write round trip.
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace Ixbedor.EventListener
    ''' <summary>
    ''' Both descendants are listed so the serializer accepts Publish2002 or Publish2100 wherever a
    ''' Publish is declared; a subtype dropped from this list could no longer arrive through a
    ''' Publish-typed member.
    ''' </summary>
    <DebuggerStepThrough(),
    System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
    DataContract(Name:="Publish", [Namespace]:="http://schemas.datacontract.org/2004/07/PADService"),
    Serializable(),
    KnownType(GetType(Publish2002)),
    KnownType(GetType(Publish2100))>
    Public Class Publish
        Implements IExtensibleDataObject, INotifyPropertyChanged

#Region "Enums"
#End Region 'Enums

#Region "Data Members"
        ''' <summary>
        ''' Left out of the binary Serializable form; it only holds members that the data contract
        ''' serializer read but could not map, so they can be written back out.
        ''' </summary>
        <NonSerialized()>
        Private extensionDataField As ExtensionDataObject

        ''' <summary>
        ''' OptionalField lets binary deserialization accept a stream that lacks this field, leaving
        ''' it Nothing instead of failing; every field marked this way below follows the same rule.
        ''' </summary>
        <OptionalField()>
        Private BatchClassField As String

        <OptionalField()>
        Private ClassesField As DocumentClass()

        ''' <summary>
        ''' When absent from an older stream this stays at its default, Guid.Empty.
        ''' </summary>
        <OptionalField()>
        Private GuidField As System.Guid

        Public Property ExtensionData() As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <DataMember()>
        Public Property BatchClass() As String
            Get
                Return Me.BatchClassField
            End Get
            Set(ByVal value As String)
                ' Compares references, not text: assigning an equal string held in a different
                ' instance still raises BatchClass, while assigning the same instance does
                ' nothing.
                If Not Object.ReferenceEquals(Me.BatchClassField, value) Then
                    Me.BatchClassField = value
                    Me.RaisePropertyChanged("BatchClass")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property Classes() As DocumentClass()
            Get
                Return Me.ClassesField
            End Get
            Set(ByVal value As DocumentClass())
                ' Only the array reference is checked, so replacing elements inside the current
                ' array changes content without any PropertyChanged; a caller that needs the
                ' notification must assign a new array.
                If Not Object.ReferenceEquals(Me.ClassesField, value) Then
                    Me.ClassesField = value
                    Me.RaisePropertyChanged("Classes")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property Guid() As System.Guid
            Get
                Return Me.GuidField
            End Get
            Set(ByVal value As System.Guid)
                ' Guid is a value type, so this compares by value; setting the same Guid twice
                ' raises the event only once.
                If Not Me.GuidField.Equals(value) Then
                    Me.GuidField = value
                    Me.RaisePropertyChanged("Guid")
                End If
            End Set
        End Property
#End Region 'Data Members

#Region "Constructors"
#End Region 'Constructors

#Region "Methods"
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected so the derived versions raise through this same event; RaiseEvent does nothing
        ''' when no handler is attached, so the setters work with no listener.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
#End Region 'Methods

    End Class

    ''' <summary>
    ''' Publish2100 is listed again so a member declared as Publish2002 can also carry the newest
    ''' version.
    ''' </summary>
    <DebuggerStepThrough(),
    System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
    DataContract(Name:="Publish2002", [Namespace]:="http://schemas.datacontract.org/2004/07/PADService"),
    Serializable(),
    KnownType(GetType(Publish2100))>
    Public Class Publish2002
        Inherits Publish

#Region "Enums"
#End Region 'Enums

#Region "Data Members"
        ''' <summary>
        ''' Missing from streams written by the base version, so it defaults to False there.
        ''' </summary>
        <OptionalField()>
        Private WFAOnBatchDeleteField As Boolean

        <DataMember()>
        Public Property WFAOnBatchDelete() As Boolean
            Get
                Return Me.WFAOnBatchDeleteField
            End Get
            Set(ByVal value As Boolean)
                If Not Me.WFAOnBatchDeleteField.Equals(value) Then
                    Me.WFAOnBatchDeleteField = value
                    Me.RaisePropertyChanged("WFAOnBatchDelete")
                End If
            End Set
        End Property
#End Region 'Data Members

#Region "Constructors"
#End Region 'Constructors

#Region "Methods"
#End Region 'Methods

    End Class

    ''' <summary>
    ''' Last version in the chain; it adds only string-array members and lists no known types
    ''' because nothing here derives from it.
    ''' </summary>
    <DebuggerStepThrough(),
    System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
    DataContract(Name:="Publish2100", [Namespace]:="http://schemas.datacontract.org/2004/07/PADService"),
    Serializable()>
    Public Class Publish2100
        Inherits Publish2002

#Region "Enums"
#End Region 'Enums

#Region "Data Members"
        <OptionalField()>
        Private AssignedGroupsField As String()

        <OptionalField()>
        Private AssignedUsersField As String()

        <OptionalField()>
        Private FieldTypeNameField As String()

        <OptionalField()>
        Private FolderClassNameField As String()

        <OptionalField()>
        Private QueuesField As String()

        <DataMember()>
        Public Property AssignedGroups() As String()
            Get
                Return Me.AssignedGroupsField
            End Get
            Set(ByVal value As String())
                ' All five arrays here use the reference rule described for Classes: in-place
                ' element edits raise nothing.
                If Not Object.ReferenceEquals(Me.AssignedGroupsField, value) Then
                    Me.AssignedGroupsField = value
                    Me.RaisePropertyChanged("AssignedGroups")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property AssignedUsers() As String()
            Get
                Return Me.AssignedUsersField
            End Get
            Set(ByVal value As String())
                If Not Object.ReferenceEquals(Me.AssignedUsersField, value) Then
                    Me.AssignedUsersField = value
                    Me.RaisePropertyChanged("AssignedUsers")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property FieldTypeName() As String()
            Get
                Return Me.FieldTypeNameField
            End Get
            Set(ByVal value As String())
                If Not Object.ReferenceEquals(Me.FieldTypeNameField, value) Then
                    Me.FieldTypeNameField = value
                    Me.RaisePropertyChanged("FieldTypeName")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property FolderClassName() As String()
            Get
                Return Me.FolderClassNameField
            End Get
            Set(ByVal value As String())
                If Not Object.ReferenceEquals(Me.FolderClassNameField, value) Then
                    Me.FolderClassNameField = value
                    Me.RaisePropertyChanged("FolderClassName")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property Queues() As String()
            Get
                Return Me.QueuesField
            End Get
            Set(ByVal value As String())
                If Not Object.ReferenceEquals(Me.QueuesField, value) Then
                    Me.QueuesField = value
                    Me.RaisePropertyChanged("Queues")
                End If
            End Set
        End Property
#End Region 'Data Members

#Region "Constructors"
#End Region 'Constructors

#Region "Methods"
#End Region 'Methods

    End Class

    ''' <summary>
    ''' Item type of Publish.Classes; it repeats the ExtensionData and notification members of
    ''' Publish because it does not inherit from it.
    ''' </summary>
    <DebuggerStepThrough(),
    System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
    DataContract(Name:="DocumentClass", [Namespace]:="http://schemas.datacontract.org/2004/07/PADService"),
    Serializable()>
    Public Class DocumentClass
        Implements IExtensibleDataObject, INotifyPropertyChanged

#Region "Enums"

#End Region 'Enums


#Region "Data Members"
        <NonSerialized()>
        Private extensionDataField As ExtensionDataObject

        <OptionalField()>
        Private ClassField As String

        <OptionalField()>
        Private FieldsField As String()

        Public Property ExtensionData() As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <DataMember()>
        Public Property [Class]() As String
            Get
                Return Me.ClassField
            End Get
            Set(ByVal value As String)
                ' The name raised is "Class", matching the property that is declared in brackets
                ' because Class is a keyword.
                If Not Object.ReferenceEquals(Me.ClassField, value) Then
                    Me.ClassField = value
                    Me.RaisePropertyChanged("Class")
                End If
            End Set
        End Property

        <DataMember()>
        Public Property Fields() As String()
            Get
                Return Me.FieldsField
            End Get
            Set(ByVal value As String())
                If Not Object.ReferenceEquals(Me.FieldsField, value) Then
                    Me.FieldsField = value
                    Me.RaisePropertyChanged("Fields")
                End If
            End Set
        End Property
#End Region 'Data Members

#Region "Constructors"
#End Region 'Constructors

#Region "Methods"
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
#End Region 'Methods

    End Class

End Namespace
