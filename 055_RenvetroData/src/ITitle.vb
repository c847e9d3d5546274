''' <summary>
''' An item shown under a title in the outline and in published output.
''' </summary>
<CLSCompliant(True)> _
Public Interface ITitle

    Property Title() As String

End Interface
