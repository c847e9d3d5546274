''' <summary>
''' An element that knows the data group it was read from.
''' </summary>
<CLSCompliant(True)> _
Public Interface IDataElement

    Property DataGroup() As DataGroupEnum

End Interface
