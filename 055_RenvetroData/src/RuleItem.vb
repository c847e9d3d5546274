' Wraps a Renvetro.Expert.Rule as a data item. Serialization is handed to the base Rule through
' private interface implementations. Persistence requests are raised as UpdateDataItem events
' carrying the action, so the code listening to the item does the actual save or removal. The
' refresh, fact-change and edit members of the fact interfaces have empty bodies, and Value
' returns the rule itself. Clone copies a rule by serializing it and deserializing the result into
' a new instance.
Imports System.ComponentModel
Imports System.Xml.Serialization
''' <summary>
''' Serialized under the root element name "Rule".
''' </summary>
<XmlRoot("Rule")> _
Public Class RuleItem
    Inherits Renvetro.Expert.Rule
    Implements IDataItem

    Private _dataGroup As DataGroupEnum

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Event UpdateDataItem As IDataItem.UpdateDataItemHandler Implements IDataItem.UpdateDataItem

    ''' <summary>
    ''' Private, so ISimpleFact.ID can be reached only through the interface; it reads and writes
    ''' the base rule's ID, the same value LongID uses.
    ''' </summary>
    Private Property ISimpleFact_ID() As String Implements Fact.ISimpleFact.ID
        Get
            Return MyBase.ID
        End Get
        Set(ByVal value As String)
            MyBase.ID = value
        End Set
    End Property

    Private Function IDataItem_Serialize() As String Implements IDataItem.Serialize
        Return MyBase.Serialize()
    End Function

    Private Sub IDataItem_Serialize(ByRef stream As System.IO.Stream) Implements IDataItem.Serialize
        MyBase.Serialize(stream)
    End Sub

    Private Sub IDataItem_Deserialize(ByVal serializedData As String) Implements IDataItem.Deserialize
        MyBase.Deserialize(serializedData)
    End Sub

    Private Sub IDataItem_Deserialize(ByVal stream As System.IO.Stream) Implements IDataItem.Deserialize
        MyBase.Deserialize(stream)
    End Sub

    Private Sub IDataItem_Deserialize(ByVal xmlElement As System.Xml.XmlElement) Implements IDataItem.Deserialize
        ' The element is passed as its OuterXml, so it goes through the base string overload with
        ' the element's own tag as root.
        MyBase.Deserialize(xmlElement.OuterXml)
    End Sub

    ''' <summary>
    ''' The item removes nothing itself; the returned value is whatever a handler leaves in
    ''' args.Result.
    ''' </summary>
    Public Function Remove() As Boolean Implements IDataItem.Remove
        Dim args As New Renvetro.Data.UpdateDataItemEventArgs(Me, Renvetro.Data.UpdateDataItemAction.Remove)
        RaiseEvent UpdateDataItem(Me, args)
        Return args.Result
    End Function

    ''' <summary>
    ''' Unlike Remove, this discards any result a handler sets.
    ''' </summary>
    Public Sub Save() Implements IDataItem.Save
        Dim args As New Renvetro.Data.UpdateDataItemEventArgs(Me, Renvetro.Data.UpdateDataItemAction.Save)
        RaiseEvent UpdateDataItem(Me, args)
    End Sub

    ''' <summary>
    ''' Raises the same event with the SaveIfPresent action.
    ''' </summary>
    Public Sub SaveIfPresent() Implements IDataItem.SaveIfPresent
        Dim args As New Renvetro.Data.UpdateDataItemEventArgs(Me, Renvetro.Data.UpdateDataItemAction.SaveIfPresent)
        RaiseEvent UpdateDataItem(Me, args)
    End Sub

    ''' <summary>
    ''' "group/ID" when a data group is set, else the bare ID.
    ''' </summary>
    Public ReadOnly Property LongID() As String Implements IDataItem.LongID
        Get
            If _dataGroup Is Nothing Then Return MyBase.ID
            Return String.Concat(_dataGroup.ID, "/", MyBase.ID)
        End Get
    End Property

    Public Sub AddHandlerForRefresh() Implements Fact.IRefresh.AddHandlerForRefresh

    End Sub

    Public Event AfterRefresh As Renvetro.Fact.AfterRefreshHandler Implements Renvetro.Fact.IRefresh.AfterRefresh

    Public Sub NotifyFactChanged(ByVal sender As Object, ByVal e As Renvetro.Fact.FactChangedEventArgs) Implements Renvetro.Fact.IFactChanged.NotifyFactChanged

    End Sub

    Public Event OnRefresh As Renvetro.Fact.OnRefreshHandler Implements Renvetro.Fact.IRefresh.OnRefresh

    Public Sub RemoveHandlerForRefresh() Implements Renvetro.Fact.IRefresh.RemoveHandlerForRefresh

    End Sub

    ''' <summary>
    ''' The rule stands as its own value, and assigned values are ignored.
    ''' </summary>
    Public Property Value() As Object Implements Renvetro.Fact.IValue.Value
        Get
            Return Me
        End Get
        Set(ByVal value As Object)

        End Set
    End Property

    Public Sub BeginEdit() Implements Renvetro.Fact.IValue.BeginEdit

    End Sub

    Public Sub CancelEdit() Implements Renvetro.Fact.IValue.CancelEdit

    End Sub

    Public Sub EndEdit() Implements Renvetro.Fact.IValue.EndEdit

    End Sub

    Public Property DataGroup() As DataGroupEnum Implements Renvetro.Data.IDataItem.DataGroup
        Get
            Return _dataGroup
        End Get
        Set(ByVal value As Renvetro.Data.DataGroupEnum)
            _dataGroup = value
        End Set
    End Property

    Public Sub Accept(ByVal visitor As Renvetro.Data.IVisitor) Implements Renvetro.Data.IDataItem.Accept
        visitor.Visit(Me)
    End Sub

    Public Function Clone() As Object Implements Renvetro.Data.IDataItem.Clone
        ' CreateInstance needs a public parameterless constructor on the runtime type.
        ' Me.Serialize and o.Deserialize resolve to the base Rule members, because RuleItem's
        ' implementations of them are private, so the copy holds what the base XML form carries.
        Dim o As RuleItem = CType(Activator.CreateInstance(Me.GetType), RuleItem)
        o.Deserialize(Me.Serialize)
        Return o
    End Function

End Class
