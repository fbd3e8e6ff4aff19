Namespace CaptureInterface.Wrapper

    ''' <summary>
    ''' The child elements of one name, counted and read by index or with For Each.
    ''' </summary>
    <CLSCompliant(False)> Public Interface IACDataElementCollection2
        Inherits IReadOnlyList(Of IACDataElement2)
    End Interface
End Namespace
