' Adapts the Radio base control to IChooser. Each ISimpleItem becomes a RadioValue keyed by the
' item's Key and labelled with markup built from its name and description. The selected key is the
' base Value, and every ValueChanged from the base is announced again as PropertyChanged for
' SelectedKey and SelectedChoice.
Imports Renvetro.Collections

Public Class RadioChooser
    Inherits Radio
    Implements Collections.IChooser


    Public Event Advance As IChooser.AdvanceEventHandler Implements IChooser.Advance

    Private _choices As IList(Of ISimpleItem)

    Private Sub RadioChooser_ValueChanged(sender As Object, e As System.EventArgs) Handles MyBase.ValueChanged
        OnPropertyChanged(New ComponentModel.PropertyChangedEventArgs("SelectedKey"))
        OnPropertyChanged(New ComponentModel.PropertyChangedEventArgs("SelectedChoice"))
    End Sub

    Public WriteOnly Property Choices As System.Collections.IEnumerable Implements IChooser.Choices
        Set(value As System.Collections.IEnumerable)
            Dim List As New List(Of ISimpleItem)
            For Each Item As Object In value
                List.Add(DirectCast(Item, ISimpleItem))
            Next
            GoodChoices = List
        End Set
    End Property

    Property GoodChoices As IList(Of ISimpleItem) Implements IChooser.GoodChoices
        Get
            Return _choices
        End Get
        Set(value As IList(Of ISimpleItem))
            _choices = value
            Dim List As New List(Of Radio.RadioValue)
            For Each Choice In _choices
                Dim Entry As New Radio.RadioValue
                Entry.Value = Choice.Key
                ' Descriptive items with a non-empty description get a spacer and a second block
                ' holding the description; all other items show only the bold name.
                If TypeOf Choice Is IDescriptiveItem Then
                    Dim DescChoice = DirectCast(Choice, IDescriptiveItem)
                    If Not String.IsNullOrEmpty(DescChoice.Description) Then
                        Entry.ShowSpacer = True
                        Entry.Text = "<b>" & DescChoice.Name & "</b><div>" & DescChoice.Description & "</div>"
                    Else
                        Entry.Text = "<b>" & DescChoice.Name & "</b>"
                    End If
                Else
                    Entry.Text = "<b>" & Choice.Name & "</b>"
                End If
                List.Add(Entry)
            Next
            ValueList = List
        End Set
    End Property


    Property SelectedChoice As Collections.ISimpleItem Implements IChooser.SelectedChoice
        Get
            For Each Item As ISimpleItem In _choices
                ' With no key selected, the first item is returned, so SelectedChoice is Nothing
                ' only when there are no choices or the key has no match.
                If SelectedKey Is Nothing OrElse Item.Key = SelectedKey Then
                    Return Item
                End If
            Next
            Return Nothing
        End Get
        Set(value As Collections.ISimpleItem)
            ' Selection goes through the key, so two items that share a key cannot be told apart.
            SelectedKey = value.Key
        End Set
    End Property

    Property SelectedKey As String Implements IChooser.SelectedKey
        Get
            ' This is the base Radio value, which GoodChoices fills with each item's Key.
            Return Value
        End Get
        Set(val As String)
            Value = val
        End Set
    End Property

End Class
