' Adapts a Capture SDK data element to the common wrapper interface by holding the SDK element and
' forwarding each call to it. Lookups that return one child wrap it in a new ACDataElement2, and
' pass Nothing through when the SDK finds no match. Lookups for many children wrap the SDK
' collection in ACDataElementCollection2, which wraps each element in turn. A new wrapper is built
' on every call, so two lookups of the same child give two distinct wrapper objects.
Imports Galtarix.Analytics.Capture.Common
Imports Galtarix.Capture.SDK.Data

<CLSCompliant(False)>
Public Class ACDataElement2
    Implements CaptureInterface.Wrapper.IACDataElement2

    ''' <summary>
    ''' Every member delegates to this SDK element. It is assigned only in the constructor.
    ''' </summary>
    Private _acDataElement As IACDataElement

    Public Sub New(ByVal acDataElement As IACDataElement)
        _acDataElement = acDataElement
    End Sub

    Public Function FindChildElementByName(ByVal childElementName As String) As CaptureInterface.Wrapper.IACDataElement2 Implements CaptureInterface.Wrapper.IACDataElement2.FindChildElementByName
        Dim ChildElement As IACDataElement

        ChildElement = _acDataElement.FindChildElementByName(childElementName)
        ' Returning Nothing here, rather than a wrapper around Nothing, lets callers test for a
        ' missing child directly.
        If ChildElement IsNot Nothing Then
            Return New ACDataElement2(ChildElement)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Exposed to interface callers as Item. Each read or write goes straight to the named
    ''' attribute on the SDK element, with nothing cached here.
    ''' </summary>
    Public Property AttributeValue(ByVal name As String) As String Implements CaptureInterface.Wrapper.IACDataElement2.Item
        Get
            Return _acDataElement.AttributeValue(name)
        End Get
        Set(value As String)
            _acDataElement.AttributeValue(name) = value
        End Set
    End Property

    Public Function FindChildElementsByName(childElementName As String) As CaptureInterface.Wrapper.IACDataElementCollection2 Implements CaptureInterface.Wrapper.IACDataElement2.FindChildElementsByName
        Dim ChildElement As IACDataElementCollection

        ChildElement = _acDataElement.FindChildElementsByName(childElementName)

        ' The collection constructor enumerates the SDK result at once and wraps every element it
        ' holds.
        Return New ACDataElementCollection2(ChildElement)
    End Function

    Public Function FindChildElementByAttribute(childElementName As String, attributeName As String, valueToMatch As String) As CaptureInterface.Wrapper.IACDataElement2 Implements CaptureInterface.Wrapper.IACDataElement2.FindChildElementByAttribute
        Dim ChildElement As IACDataElement

        ChildElement = _acDataElement.FindChildElementByAttribute(childElementName, attributeName, valueToMatch)
        If ChildElement IsNot Nothing Then
            Return New ACDataElement2(ChildElement)
        End If

        Return Nothing
    End Function

    Public Function CreateChildElement(ByVal childElementName As String) As CaptureInterface.Wrapper.IACDataElement2 Implements CaptureInterface.Wrapper.IACDataElement2.CreateChildElement
        ' No null check is made, so a wrapper is returned whatever the SDK gives back.
        Return New ACDataElement2(_acDataElement.CreateChildElement(childElementName))
    End Function

    Public ReadOnly Property ElementName() As String Implements CaptureInterface.Wrapper.IACDataElement2.ElementName
        Get
            Return _acDataElement.ElementName
        End Get
    End Property

    Public Function AttributeExists(ByVal attributeName As String) As Boolean Implements CaptureInterface.Wrapper.IACDataElement2.AttributeExists
        Return _acDataElement.AttributeExists(attributeName)
    End Function
End Class
