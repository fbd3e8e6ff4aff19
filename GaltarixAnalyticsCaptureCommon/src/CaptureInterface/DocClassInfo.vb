' Carries a document class name and the custom storage strings that belong to it; both start as
' Nothing and are only stored and returned, with no checks or lookups.
Namespace CaptureInterface
Public Class DocClassInfo
    Public Sub New()

    End Sub
    Private _Name As String
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Private _Css As IEnumerable(Of ICustomStorageString)
    Public Property Css() As IEnumerable(Of ICustomStorageString)
        Get
            Return _Css
        End Get
        Set(ByVal value As IEnumerable(Of ICustomStorageString))
            _Css = value
        End Set
    End Property

End Class
End Namespace
