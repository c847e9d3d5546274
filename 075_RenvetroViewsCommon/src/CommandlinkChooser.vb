' Shows each choice as a CommandLink in a FlowLayoutPanel and treats a click as both a selection
' and a request to move on. Choices or GoodChoices rebuilds the links, and each link's Name
' carries its item's Key. A click maps that Name back to an item through SelectedKey, raises
' PropertyChanged for SelectedChoice and SelectedKey, then raises Advance. The selection lives
' only in _SelectedChoice and is kept when the list is replaced.
Imports Renvetro.Collections, Renvetro.GUI
Public Class CommandlinkChooser
    Implements Renvetro.Collections.IChooser
    Public WriteOnly Property Choices() As System.Collections.IEnumerable Implements Renvetro.Collections.IChooser.Choices
        Set(ByVal value As System.Collections.IEnumerable)
            ' Copies any enumerable into a list of ISimpleItem so the GoodChoices setter can
            ' rebuild the links from it.
            Dim newChoices As New List(Of ISimpleItem)
            For Each item In value
                newChoices.Add(item)
            Next
            GoodChoices = newChoices
        End Set
    End Property

    Private _choices As IList(Of ISimpleItem)
    Public Property GoodChoices() As System.Collections.Generic.IList(Of ISimpleItem) Implements Renvetro.Collections.IChooser.GoodChoices
        Get
            Return _choices
        End Get
        Set(ByVal value As System.Collections.Generic.IList(Of ISimpleItem))
            ' Walks backwards because disposing a link removes it from the panel's Controls, which
            ' would shift the indices under a forward loop; other controls in the panel stay, and
            ' the handler is detached before disposal.
            For i As Integer = FlowLayoutPanel.Controls.Count - 1 To 0 Step -1
                Dim OldLink As CommandLink = TryCast(FlowLayoutPanel.Controls(i), CommandLink)
                If OldLink IsNot Nothing Then
                    RemoveHandler OldLink.Click, AddressOf CommandLink_Click
                    OldLink.Dispose()
                End If
            Next
            _choices = value
            For Each item In _choices
                Dim Link As New CommandLink
                ' CommandLink_Click uses this Key to find the chosen item again.
                Link.Name = item.Key
                Link.Text = item.Name
                If TypeOf (item) Is Renvetro.Collections.IDescriptiveItem Then
                    Link.Description = DirectCast(item, Renvetro.Collections.IDescriptiveItem).Description
                End If
                AddHandler Link.Click, AddressOf CommandLink_Click
                FlowLayoutPanel.Controls.Add(Link)
            Next
        End Set
    End Property

    Private Sub CommandLink_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Finds the item by the clicked link's Name, so listeners to the events that follow read
        ' the new selection, and Advance comes last.
        SelectedKey = DirectCast(sender, CommandLink).Name
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("SelectedChoice"))
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("SelectedKey"))
        RaiseEvent Advance(Me, EventArgs.Empty)
    End Sub

    Private _SelectedChoice As Renvetro.Collections.ISimpleItem
    Public Property SelectedChoice() As Renvetro.Collections.ISimpleItem Implements Renvetro.Collections.IChooser.SelectedChoice
        Get
            Return _SelectedChoice
        End Get
        Set(ByVal value As Renvetro.Collections.ISimpleItem)
            ' Setting this directly raises no PropertyChanged.
            _SelectedChoice = value
        End Set
    End Property

    Public Property SelectedKey() As String Implements Renvetro.Collections.IChooser.SelectedKey
        Get
            If SelectedChoice Is Nothing Then Return Nothing
            Return SelectedChoice.Key
        End Get
        Set(ByVal value As String)
            ' GoodChoices must be set first; with duplicate keys the last match wins, and an
            ' unknown key leaves the previous selection unchanged.
            For Each item In _choices
                If item.Key = value Then
                    _SelectedChoice = item
                End If
            Next
        End Set
    End Property

    Public Event Advance(ByVal sender As Object, ByVal e As EventArgs) Implements Renvetro.Collections.IChooser.Advance
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Sub New()
        ' This call is required by the Windows Form Designer. 
        InitializeComponent()
        'Any initialization after the InitializeComponent() call.
    End Sub

End Class
