' Lets the user pick one choice from a combo box, with an optional caption label to its left.
' Choices copies any enumerable into a list and hands it to GoodChoices, which refills the combo
' box and preselects its first item. The combo box itself holds the selection, so SelectedChoice
' and SelectedKey read and write through it. A change of its selection, from the user or from
' code, raises PropertyChanged for both properties.
Imports Renvetro.Collections
Public Class DropdownChooser
    Implements System.ComponentModel.INotifyPropertyChanged, IChooser

    Public Overrides Property Text() As String
        Get
            Return Label6.Text
        End Get
        Set(ByVal value As String)
            ' A null or empty caption hides the label, and Label6_TextChanged then slides the
            ' combo box into the label's place.
            Label6.Visible = Not String.IsNullOrEmpty(value)
            Label6.Text = value
        End Set
    End Property

    Private _choices As IList(Of ISimpleItem)

    Public WriteOnly Property Choices() As System.Collections.IEnumerable Implements IChooser.Choices
        Set(ByVal value As System.Collections.IEnumerable)
            Dim newChoices As New List(Of ISimpleItem)
            For Each item In value
                newChoices.Add(item)
            Next
            GoodChoices = newChoices
        End Set
    End Property

    Public Property GoodChoices() As System.Collections.Generic.IList(Of ISimpleItem) Implements IChooser.GoodChoices
        Get
            Return _choices
        End Get
        Set(ByVal value As System.Collections.Generic.IList(Of ISimpleItem))
            _choices = value
            ComboBoxChoices.Items.Clear()
            For Each Item In _choices
                ComboBoxChoices.Items.Add(Item)
            Next

            If ComboBoxChoices.Items.Count > 0 Then
                ' A non-empty list starts with a selection and raises PropertyChanged through
                ' ComboBoxChoices_SelectedValueChanged; an empty list leaves SelectedChoice
                ' Nothing.
                ComboBoxChoices.SelectedIndex = 0
            End If
        End Set
    End Property

    Public Property SelectedChoice() As ISimpleItem Implements IChooser.SelectedChoice
        Get
            Return DirectCast(ComboBoxChoices.SelectedItem, ISimpleItem)
        End Get
        Set(ByVal value As ISimpleItem)
            ComboBoxChoices.SelectedItem = value
        End Set
    End Property

    Public Property SelectedKey() As String Implements IChooser.SelectedKey
        Get
            If SelectedChoice Is Nothing Then Return Nothing
            Return SelectedChoice.Key
        End Get
        Set(ByVal value As String)
            ' Goes through SelectedChoice so the combo box and its change events follow; with
            ' duplicate keys the last match wins, and an unknown key keeps the current selection.
            For Each choice In _choices
                If choice.Key = value Then
                    SelectedChoice = choice
                End If
            Next
        End Set
    End Property

    Private Sub Label6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label6.TextChanged
        If String.IsNullOrEmpty(Label6.Text) Then
            ' For example, a label at Left 3 and Width 60 puts the combo box at Left 63, and with
            ' no caption it starts at 3.
            ComboBoxChoices.Left = Label6.Left
        Else
            ComboBoxChoices.Left = Label6.Width + Label6.Left
        End If

    End Sub

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Private Sub ComboBoxChoices_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxChoices.SelectedValueChanged
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("SelectedChoice"))
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("SelectedKey"))
    End Sub

    Public Event Advance(ByVal sender As Object, ByVal e As System.EventArgs) Implements IChooser.Advance

    Public Sub New()
        ' This call is required by the Windows Form Designer. 
        InitializeComponent()
        'Any initialization after the InitializeComponent() call.

    End Sub

End Class
