' Narrows IDataItemCollection to SettingItem, with typed indexers, a typed Save, and an Add that
' takes a name and a value.
Imports System
Imports System.Collections.Generic

Public Interface ISettingItemCollection
    Inherits ICollection, IDataItemCollection

    Overloads Sub Save(ByRef item As SettingItem)

    Overloads Function Add(ByVal name As String, ByVal value As Object) As SettingItem

    Default Shadows Property Item(ByVal index As Integer) As SettingItem
    Default Shadows Property Item(ByVal key As String) As SettingItem


End Interface
