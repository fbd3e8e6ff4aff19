' Holds a module's name and id as immutable strings, set once in the constructor and exposed
' through ICaptureModule. Neither value is checked, so Nothing passes through unchanged.
Namespace CaptureInterface
Public Class CaptureModule
    Implements ICaptureModule

    Private ReadOnly _name As String
    Private ReadOnly _id As String

    Public Sub New(name As String, id As String)
        _name = name
        _id = id
    End Sub

    Public ReadOnly Property Name As String Implements ICaptureModule.Name
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property Id As String Implements ICaptureModule.Id
        Get
            Return _id
        End Get
    End Property
End Class
End Namespace
