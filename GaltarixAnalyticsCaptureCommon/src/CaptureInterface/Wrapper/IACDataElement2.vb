' Element of a hierarchical data tree. Child elements can be found by name or by attribute value,
' or created, and attributes are read and written through the default indexer. AttributeExists
' lets a caller check for an attribute before reading it.
Namespace CaptureInterface.Wrapper

    <CLSCompliant(False)> Public Interface IACDataElement2
        Function FindChildElementByName(elementName As String) As IACDataElement2
        Default Property Item(attributeName As String) As String
        Function FindChildElementsByName(elementName As String) As IACDataElementCollection2
        Function FindChildElementByAttribute(elementName As String, attributeName As String, attributeValue As String) As IACDataElement2
        Function CreateChildElement(elementName As String) As IACDataElement2
        ReadOnly Property ElementName As String
        Function AttributeExists(attributeName As String) As Boolean
        
    End Interface
End Namespace
