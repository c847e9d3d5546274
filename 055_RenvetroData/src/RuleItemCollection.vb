' Holds rule items keyed by ID and exposes them through IRuleCollection by passing each interface
' member to the matching base collection member.
Imports System.Xml.Serialization
Imports Renvetro.Data.Sections

''' <summary>
''' Exposes the rules to Renvetro.Expert through IRuleCollection.
''' </summary>
Public Class RuleItemCollection
    Inherits DataItemCollection(Of RuleItem)
    Implements Renvetro.Expert.IRuleCollection


    ''' <summary>
    ''' Each rule is keyed by its ID for the base collection's key lookups, so rules whose IDs are
    ''' the same collide on the key.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As RuleItem) As String
        Return item.ID
    End Function

    Private Function IRuleCollection_Contains(ByVal key As String) As Boolean Implements Renvetro.Expert.IRuleCollection.Contains
        Return Contains(key)
    End Function

    Private Property IRuleCollection_ID() As String Implements Renvetro.Expert.IRuleCollection.ID
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property

    Private Property IRuleCollection_Item(ByVal index As Integer) As Renvetro.Expert.IRule Implements Renvetro.Expert.IRuleCollection.Item
        Get
            ' The cast selects the integer indexer of Collection(Of RuleItem). On set, a value
            ' that is not a RuleItem fails the conversion.
            Return CType(Me, System.Collections.ObjectModel.Collection(Of RuleItem))(index)
        End Get
        Set(ByVal value As Renvetro.Expert.IRule)
            CType(Me, System.Collections.ObjectModel.Collection(Of RuleItem))(index) = CType(value, RuleItem)
        End Set
    End Property

    Private Property IRuleCollection_Item(ByVal key As String) As Renvetro.Expert.IRule Implements Renvetro.Expert.IRuleCollection.Item
        Get
            ' Key lookup uses the base collection, while assigning by key is ignored.
            Return MyBase.Item(key)
        End Get
        Set(ByVal value As Renvetro.Expert.IRule)

        End Set
    End Property
End Class
