' Cancelable event arguments that carry a start outline node and its sibling collection; Cancel
' starts False, and both values stay Nothing until something sets them.
Imports System.ComponentModel


Public Class GetStartNodeEventArgs
    Inherits CancelEventArgs

    Public StartNode As IOutlineNode
    Dim _startNodeSiblings As IOutlineNodeCollection
    Public Sub New()
        MyBase.New(False)
    End Sub

    Public Property StartNodeSiblings() As IOutlineNodeCollection
        Get
            Return _startNodeSiblings
        End Get
        Set(ByVal value As IOutlineNodeCollection)
            _startNodeSiblings = value
        End Set
    End Property

End Class
