' Stand-in for the capture host's SDK (data elements): an element tree over XML, written from the
' calls the analytics plug-in makes. It is not the host's own library.
Namespace Data

    Public Interface IACDataElement
        Function FindChildElementByName(childElementName As String) As IACDataElement
        Function FindChildElementsByName(childElementName As String) As IACDataElementCollection
        Function FindChildElementByAttribute(childElementName As String, attributeName As String, valueToMatch As String) As IACDataElement
        Function CreateChildElement(childElementName As String) As IACDataElement
        Property AttributeValue(attributeName As String) As String
        ReadOnly Property ElementName As String
        Function AttributeExists(attributeName As String) As Boolean
    End Interface

    Public Interface IACDataElementCollection
        Inherits IEnumerable
    End Interface

    ''' <summary>
    ''' One XML element. A missing child gives Nothing and a missing attribute reads as "".
    ''' </summary>
    Public Class ACDataElement
        Implements IACDataElement

        Public ReadOnly Element As XmlElement

        Public Sub New(element As XmlElement)
            Me.Element = element
        End Sub

        Public Function FindChildElementByName(childElementName As String) As IACDataElement Implements IACDataElement.FindChildElementByName
            Dim child = Element(childElementName)
            Return If(child Is Nothing, Nothing, New ACDataElement(child))
        End Function

        Public Function FindChildElementsByName(childElementName As String) As IACDataElementCollection Implements IACDataElement.FindChildElementsByName
            Dim children As New ACDataElementCollection()
            For Each child As XmlNode In Element.ChildNodes
                If child.NodeType = XmlNodeType.Element AndAlso child.Name = childElementName Then
                    children.Add(New ACDataElement(child))
                End If
            Next
            Return children
        End Function

        Public Function FindChildElementByAttribute(childElementName As String, attributeName As String, valueToMatch As String) As IACDataElement Implements IACDataElement.FindChildElementByAttribute
            For Each child As ACDataElement In FindChildElementsByName(childElementName)
                If child.Element.GetAttribute(attributeName) = valueToMatch Then Return child
            Next
            Return Nothing
        End Function

        Public Function CreateChildElement(childElementName As String) As IACDataElement Implements IACDataElement.CreateChildElement
            Return New ACDataElement(Element.AppendChild(Element.OwnerDocument.CreateElement(childElementName)))
        End Function

        Public Property AttributeValue(attributeName As String) As String Implements IACDataElement.AttributeValue
            Get
                Return Element.GetAttribute(attributeName)
            End Get
            Set(value As String)
                Element.SetAttribute(attributeName, value)
            End Set
        End Property

        Public ReadOnly Property ElementName As String Implements IACDataElement.ElementName
            Get
                Return Element.Name
            End Get
        End Property

        Public Function AttributeExists(attributeName As String) As Boolean Implements IACDataElement.AttributeExists
            Return Element.HasAttribute(attributeName)
        End Function
    End Class

    Public Class ACDataElementCollection
        Inherits List(Of IACDataElement)
        Implements IACDataElementCollection
    End Class

End Namespace
