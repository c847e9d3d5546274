Imports System.Collections
Namespace Entity.DocComponentEntity.DocComponentEnumerator
Public Class PostOrderEnumerator
    Inherits DocComponentEnumerator

    ''' <summary>
    ''' Lets MoveNext tell when the walk starts at the root and when it would climb back to it, so
    ''' the root itself is never yielded.
    ''' </summary>
    Private ReadOnly _postOrderRoot As DocComponent

    Public Sub New(ByVal docComponent As DocComponent)
        MyBase.New(docComponent)
        _postOrderRoot = docComponent
    End Sub

    ''' <summary>
    ''' Follows first children down to a node with none, which is the first post-order node of that
    ''' subtree; a childless node returns itself.
    ''' </summary>
    Private Shared Function FirstLeaf(ByVal node As DocComponent) As DocComponent
        While node.Children.Count > 0
            node = node.Children(0)
        End While
        Return node
    End Function

    ''' <summary>
    ''' Visits the descendants of the starting component in post-order: each node's children come
    ''' before the node itself, and earlier siblings come before later ones.
    ''' </summary>
    Public Overrides Function MoveNext() As Boolean
        If _currentDocComponent Is _postOrderRoot Then
            If _currentDocComponent.Children.Count = 0 Then Return False
            ' For a root R with children A(a1, a2) and B, the order is a1, a2, A, B, then False.
            _currentDocComponent = FirstLeaf(_currentDocComponent)
            Return True
        End If
        Dim _parent As DocComponent = _currentDocComponent.Parent
        If _parent Is Nothing Then Return False
        Dim _index As Integer = _parent.Children.IndexOf(_currentDocComponent)
        If _index < _parent.Children.Count - 1 Then
            ' The next sibling's subtree comes next, starting at its first leaf.
            _currentDocComponent = FirstLeaf(_parent.Children(_index + 1))
            Return True
        End If
        ' Every child of the root is done, so stop rather than yield the root.
        If _parent Is _postOrderRoot Then Return False
        ' Its last child is finished, so the parent follows its children.
        _currentDocComponent = _parent
        Return True
    End Function
    ''' <summary>
    ''' Both enumerator accessors pass straight through to the base.
    ''' </summary>
    Public Overrides Function GetUnTypedEnumerator() As IEnumerator
        Return MyBase.GetUnTypedEnumerator()
    End Function
    Public Overrides Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of DocComponent)
        Return MyBase.GetEnumerator()
    End Function

    ''' <summary>
    ''' Returns the same object as the typed Current.
    ''' </summary>
    Public Overrides ReadOnly Property CurrentObject As Object
        Get
            Return MyBase.Current
        End Get
    End Property
End Class
End Namespace
