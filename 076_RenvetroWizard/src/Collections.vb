' The choice contracts of Renvetro.Collections, kept here because the wizard's choosers (Chooser
' folder) are the lowest part that uses them.
Namespace Global.Renvetro.Collections

    ''' <summary>
    ''' An item known by Key and shown by Name, as in a list of choices.
    ''' </summary>
    Public Interface ISimpleItem
        Property Key() As String
        Property Name() As String
    End Interface

    ''' <summary>
    ''' An item that also has a Description to show beside it.
    ''' </summary>
    Public Interface IDescriptiveItem
        Inherits ISimpleItem

        Property Description() As String
    End Interface

    ''' <summary>
    ''' A view that lets the user choose one of Choices. Advance is raised when the choice is
    ''' confirmed, as by a double-click.
    ''' </summary>
    Public Interface IChooser
        Inherits System.ComponentModel.INotifyPropertyChanged

        Event Advance(ByVal sender As Object, ByVal e As EventArgs)
        WriteOnly Property Choices() As System.Collections.IEnumerable
        Property GoodChoices() As IList(Of ISimpleItem)
        Property SelectedChoice() As ISimpleItem
        Property SelectedKey() As String
    End Interface

End Namespace
