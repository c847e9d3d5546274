' Carries fact-change notifications: FactChangedEventArgs holds the fact involved, the fact it
' replaced and a FactChangedAction naming the kind of change, while FactRefreshCancelEventArgs
' holds one fact and inherits a Cancel flag from CancelEventArgs that a handler can set before a
' refresh. Every property is a plain read-write field.
Imports System.ComponentModel


<CLSCompliant(True)> _
Public Class FactChangedEventArgs
    Inherits System.EventArgs

    Private _item As IFact
    Private _oldItem As IFact
    Private _groupId As String
    Private _action As FactChangedAction

    ''' <summary>
    ''' GroupID is not taken here; it stays Nothing until a caller sets the property.
    ''' </summary>
    Sub New(ByVal Item As IFact, ByVal oldItem As IFact, ByVal action As FactChangedAction)
        _item = Item
        _oldItem = oldItem
        _action = action

    End Sub

    Public Property Action() As FactChangedAction
        Get
            Return _action
        End Get
        Set(ByVal value As FactChangedAction)
            _action = value
        End Set
    End Property

    Public Property Item() As IFact
        Get
            Return _item
        End Get
        Set(ByVal value As IFact)
            _item = value
        End Set
    End Property

    Public Property OldItem() As IFact
        Get
            Return _oldItem
        End Get
        Set(ByVal value As IFact)
            _oldItem = value
        End Set
    End Property

    Public Property GroupID() As String
        Get
            Return _groupId
        End Get
        Set(ByVal value As String)
            _groupId = value
        End Set
    End Property
End Class


<CLSCompliant(True)> _
Public Class FactRefreshCancelEventArgs
    Inherits CancelEventArgs

    Private _item As IFact

    Sub New(ByVal item As IFact)
        _item = item
    End Sub

    Public Property Item() As IFact
        Get
            Return _item
        End Get
        Set(ByVal value As IFact)
            _item = value
        End Set
    End Property
End Class

<CLSCompliant(True)> _
Public Enum FactChangedAction
    ''' <summary>
    ''' Unknown is the first member, so it is the value 0 that an unset FactChangedAction holds.
    ''' </summary>
    Unknown
    Save
    Remove
    Add
    Refresh
    Clear
    DataLoaded
    Updated
    Rebuilt
    Renamed

End Enum
