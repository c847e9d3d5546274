' Typed settings collection built on DataItemCollectionXML, which receives the ID, base name and
' XML group element. Its indexers cast the base results to SettingItem, and Add creates an entry
' by key, assigns its value and saves it right away.
Imports System.Xml


Public Class SettingItemCollectionXML(Of T As {SettingItem})
    Inherits DataItemCollectionXML(Of T)
    Implements ISettingItemCollection


    Dim _baseNameForSerialization As String = "Settings"
    Dim _ID As String

    Sub New(ByVal ID As String, ByVal groupName As String, ByVal baseName As String, ByVal xmlGroupElement As System.Xml.XmlElement)
        MyBase.New(ID, baseName, xmlGroupElement)
        _ID = ID

        Me.UseFactChangedEvent = True

    End Sub

    Public Property BaseNameForSerialization() As String
        Get
            Return _baseNameForSerialization
        End Get
        Set(ByVal Value As String)
            _baseNameForSerialization = Value
        End Set
    End Property

    ''' <summary>
    ''' DirectCast passes Nothing through and throws InvalidCastException when the base returns
    ''' something other than a SettingItem.
    ''' </summary>
    Public Shadows Property Item(ByVal index As Integer) As SettingItem Implements ISettingItemCollection.Item
        Get
            Return DirectCast(MyBase.Item(index), SettingItem)
        End Get
        Set(ByVal Value As SettingItem)
            MyBase.Item(index) = Value
        End Set
    End Property

    Public Shadows Property Item(ByVal key As String) As SettingItem Implements ISettingItemCollection.Item
        Get
            Return DirectCast(MyBase.Item(key), SettingItem)
        End Get
        Set(ByVal Value As SettingItem)
            MyBase.Item(key) = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied into an IDataItem variable so it can be passed ByRef to the base Save; if the base
    ''' replaces that reference, the caller's item is not updated.
    ''' </summary>
    Public Overloads Sub Save(ByRef item As SettingItem) Implements ISettingItemCollection.Save
        Dim dataItem As IDataItem = item
        MyBase.Save(dataItem)
    End Sub

    ''' <summary>
    ''' The name serves as the base Add key. The item is saved as soon as its value is set, so every
    ''' Add also saves.
    ''' </summary>
    Public Overloads Function Add(ByVal name As String, ByVal value As Object) As SettingItem Implements ISettingItemCollection.Add
        Dim item As T = DirectCast(MyBase.Add(name), T)
        item.Value = value
        Me.Save(CType(item, SettingItem))
        Return CType(item, SettingItem)
    End Function


End Class
