Namespace Renvetro.Collections

    ' ISimpleItem, IDescriptiveItem and IChooser are kept in 076 Wizard, the lowest part that uses
    ' them.

    Public Class SimpleItem
        Implements ISimpleItem

        Public Property Key() As String Implements ISimpleItem.Key
        Public Property Name() As String Implements ISimpleItem.Name

        ''' <summary>
        ''' Lists show an item by its Name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class DescriptiveItem
        Inherits SimpleItem
        Implements IDescriptiveItem

        Public Property Description() As String Implements IDescriptiveItem.Description
    End Class

    Public Class Items(Of T)
        Inherits List(Of T)

    End Class

End Namespace
