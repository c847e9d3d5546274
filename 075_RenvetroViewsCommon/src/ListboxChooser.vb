' Shows IChooser choices in a ListBox with a title and a description label, and selects the first
' item whenever choices are loaded. Choices casts any sequence to ISimpleItem and passes it to
' GoodChoices, which refills the list. A selection change raises PropertyChanged for
' SelectedChoice and SelectedKey and updates the description. It also raises SelectedItemChanged
' unless the change came from loading. Double-clicking a selected item raises Advance.
Imports Renvetro.Collections

Public Class ListboxChooser
    Implements IChooser, ComponentModel.INotifyPropertyChanged

    Public Event Advance As IChooser.AdvanceEventHandler Implements IChooser.Advance
    Public Event SelectedItemChanged(sender As Object, e As EventArgs)
    ''' <summary>
    ''' Set only around the automatic first-item selection in GoodChoices, so that selection does
    ''' not raise SelectedItemChanged.
    ''' </summary>
    Dim IgnoreClick As Boolean = False

    Private _Choices As IList(Of ISimpleItem)
    Public WriteOnly Property Choices As System.Collections.IEnumerable Implements IChooser.Choices
        Set(value As System.Collections.IEnumerable)
            Dim List As New List(Of ISimpleItem)
            For Each Item As Object In value
                ' Every item must implement ISimpleItem; any other object makes DirectCast throw
                ' InvalidCastException.
                List.Add(DirectCast(Item, ISimpleItem))
            Next
            GoodChoices = List
        End Set
    End Property

    Property GoodChoices As IList(Of ISimpleItem) Implements IChooser.GoodChoices
        Get
            Return _Choices
        End Get
        Set(value As IList(Of ISimpleItem))
            _Choices = value
            Me.ListBox.Items.Clear()
            For Each Item As ISimpleItem In _Choices
                Me.ListBox.Items.Add(Item)
            Next
            If ListBox.Items.Count > 0 Then
                IgnoreClick = True
                ' Selecting the first item still raises PropertyChanged and updates the
                ' description, because only SelectedItemChanged checks IgnoreClick.
                ListBox.SelectedItem = ListBox.Items(0)
                IgnoreClick = False
            End If
        End Set
    End Property


    Public Property Title As String
        Set(value As String)
            Me.LabelTitle.Text = value
        End Set
        Get
            Return LabelTitle.Text
        End Get
    End Property

    Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    Private Sub ListBox_DoubleClick(sender As Object, e As EventArgs) Handles ListBox.DoubleClick
        If ListBox.SelectedItem IsNot Nothing Then
            RaiseEvent Advance(Me, EventArgs.Empty)
        End If
    End Sub

    Private Sub ListBox1_SelectedValueChanged(sender As Object, e As EventArgs) Handles ListBox.SelectedValueChanged
        If IgnoreClick = False Then
            RaiseEvent SelectedItemChanged(Me, EventArgs.Empty)
        End If
        ' With no selection, or an item that does not implement IDescriptiveItem, the description
        ' is cleared.
        If TypeOf SelectedChoice Is IDescriptiveItem Then
            Me.LabelDescription.Text = DirectCast(SelectedChoice, IDescriptiveItem).Description
        Else
            Me.LabelDescription.Text = ""
        End If
    End Sub


    Property SelectedChoice As ISimpleItem Implements IChooser.SelectedChoice
        Get
            Return ListBox.SelectedItem
        End Get
        Set(value As ISimpleItem)
            ListBox.SelectedItem = value
        End Set
    End Property

    Property SelectedKey As String Implements IChooser.SelectedKey
        Get
            If SelectedChoice Is Nothing Then Return Nothing
            Return SelectedChoice.Key
        End Get
        Set(value As String)
            ' The scan runs over every item without stopping, so when keys repeat the last match
            ' wins. A key with no match leaves the selection as it is.
            For Each Item In _Choices
                If Item.Key = value Then SelectedChoice = Item
            Next
        End Set
    End Property


    Private Sub ComboBoxChoices_SelectedValueChanged(sender As Object, e As EventArgs) Handles ListBox.SelectedValueChanged
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs("SelectedChoice"))
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs("SelectedKey"))
    End Sub

End Class
