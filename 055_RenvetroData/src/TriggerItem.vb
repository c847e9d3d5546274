' Adapts the base Trigger type to the IDataItem contract so triggers can be held in a data item
' collection. Serialization and deserialization forward to the base Trigger methods, and XML
' serialization uses a Trigger root element. Save, SaveIfPresent and Remove do no work themselves.
' They raise UpdateDataItem with an action and leave the work to the subscriber, which reports
' back through the event arguments. Most IFact and editing members are empty, and Value returns
' the item itself.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

<XmlRoot("Trigger")> _
Public Class TriggerItem : Inherits Renvetro.Expert.Trigger : Implements IDataItem

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Private Overloads Function Serialize1() As String Implements IDataItem.Serialize
        Return MyBase.Serialize
    End Function

    Private Overloads Sub Serialize1(ByRef stream As Stream) Implements IDataItem.Serialize
        Serialize(stream)
    End Sub

    Private Overloads Sub Deserialize1(ByVal serializedData As String) Implements IDataItem.Deserialize
        Deserialize(serializedData)
    End Sub

    Private Overloads Sub Deserialize1(ByVal stream As Stream) Implements IDataItem.Deserialize
        Deserialize(stream)
    End Sub

    Private Overloads Sub Deserialize1(ByVal xmlElement As XmlElement) Implements IDataItem.Deserialize
        ' The element's OuterXml goes through the string overload, so the XmlElement and string
        ' forms share one parsing path.
        Deserialize(xmlElement.OuterXml)
    End Sub


#Region " IDataItem Implementation "


#Region " ISimpleFact Implementation "

    ''' <summary>
    ''' Maps ISimpleFact.ID onto the base ID property, so both names read and write the same value.
    ''' </summary>
    Private Overloads Property ID1() As String Implements Fact.ISimpleFact.ID
        Get
            Return Me.ID
        End Get
        Set(ByVal value As String)
            Me.ID = value
        End Set
    End Property

#End Region

#Region " IDataItem Interface "

    Public Event UpdateDataItem As IDataItem.UpdateDataItemHandler Implements IDataItem.UpdateDataItem

    ''' <summary>
    ''' Returns False unless a handler sets Result on the arguments; with no subscriber nothing
    ''' happens and the result is False.
    ''' </summary>
    Public Function Remove() As Boolean Implements IDataItem.Remove

        Dim ua As New UpdateDataItemEventArgs(Me, UpdateDataItemAction.Remove)
        RaiseEvent UpdateDataItem(Me, ua)
        Remove = ua.Result

    End Function

    ''' <summary>
    ''' Unlike Remove, this ignores any Result the handler sets.
    ''' </summary>
    Public Overloads Sub Save() Implements IDataItem.Save
        Dim ua As New UpdateDataItemEventArgs(Me, UpdateDataItemAction.Save)
        RaiseEvent UpdateDataItem(Me, ua)
    End Sub

    ''' <summary>
    ''' Raises the same event with the SaveIfPresent action.
    ''' </summary>
    Public Sub SaveIfPresent() Implements IDataItem.SaveIfPresent
        Dim ua As New UpdateDataItemEventArgs(Me, UpdateDataItemAction.SaveIfPresent)
        RaiseEvent UpdateDataItem(Me, ua)
    End Sub

    ''' <summary>
    ''' "group/ID" when a data group is set, else the bare ID.
    ''' </summary>
    Public ReadOnly Property LongID() As String Implements IDataItem.LongID
        Get
            If _dataGroup Is Nothing Then Return Me.ID
            Return String.Concat(_dataGroup.ID, "/", Me.ID)
        End Get
    End Property

#End Region

#Region " IFact Interface "

    ''' <summary>
    ''' Refresh handler management does nothing here, and AfterRefresh and OnRefresh are never
    ''' raised in this class.
    ''' </summary>
    Public Sub AddHandlerForRefresh() Implements Fact.IFact.AddHandlerForRefresh
    End Sub

    Public Event AfterRefresh As Fact.AfterRefreshHandler Implements Fact.IFact.AfterRefresh

    Public Sub NotifyFactChanged(ByVal sender As Object, ByVal e As Fact.FactChangedEventArgs) Implements Fact.IFact.NotifyFactChanged

    End Sub

    Public Event OnRefresh As Fact.OnRefreshHandler Implements Fact.IFact.OnRefresh


    Public Sub RemoveHandlerForRefresh() Implements Fact.IFact.RemoveHandlerForRefresh
    End Sub


    ''' <summary>
    ''' Value is the item itself, and assignments to it are ignored.
    ''' </summary>
    Public Property Value() As Object Implements Fact.IFact.Value
        Get
            Return Me
        End Get
        Set(ByVal value As Object)

        End Set
    End Property

    Public Sub BeginEdit() Implements Fact.IEditableFact.BeginEdit

    End Sub

    Public Sub CancelEdit() Implements Fact.IEditableFact.CancelEdit

    End Sub

    Public Sub EndEdit() Implements Fact.IEditableFact.EndEdit

    End Sub

#End Region

#Region " IDataElement Interface "

    Private _dataGroup As DataGroupEnum

    ''' <summary>
    ''' A DataItemCollection sets this each time the item is read through its IDataItemCollection
    ''' indexers; LongID uses it.
    ''' </summary>
    Public Property DataGroup() As DataGroupEnum Implements IDataElement.DataGroup
        Get
            Return _dataGroup
        End Get
        Set(ByVal value As DataGroupEnum)
            _dataGroup = value
        End Set
    End Property

#End Region

#Region " IVisitable Interface "

    ''' <summary>
    ''' The cast makes overload resolution pick the visitor's IDataItem overload instead of one for
    ''' the concrete type.
    ''' </summary>
    Public Sub Accept(ByVal visitor As IVisitor) Implements IDataItem.Accept
        visitor.Visit(DirectCast(Me, IDataItem))
    End Sub

#End Region

#Region " ICloneable Implementation "

    ''' <summary>
    ''' Copies by a serialization round trip. A fresh instance of the runtime type, which needs a
    ''' parameterless constructor, is filled from this item's serialized text, so only what
    ''' Serialize writes is copied.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim di As IDataItem
        di = DirectCast(Activator.CreateInstance(Me.GetType), IDataItem)
        di.Deserialize(Me.Serialize)
        Return di
    End Function

#End Region

#End Region

End Class
