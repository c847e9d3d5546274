' Walks a tree of DocComponent nodes in depth-first pre-order, acting as both the collection and
' its own enumerator over one shared current node. MoveNext goes down to a first child, or else
' climbs through parents until one has a later sibling. For Each calls MoveNext before it reads
' Current, so the starting node is skipped. The walk also runs past the starting node's subtree
' into the rest of the tree.
Imports System.Collections
Imports System.Collections.Generic
Namespace Entity.DocComponentEntity.DocComponentEnumerator
Public MustInherit Class DocComponentEnumerator
    Implements IEnumerator(Of DocComponent), IEnumerable(Of DocComponent)
    ''' <summary>
    ''' Position of the walk. It starts as the constructor's node, so reading Current before any
    ''' MoveNext gives that node.
    ''' </summary>
    Protected _currentDocComponent As DocComponent

    Public Overridable Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of DocComponent) Implements System.Collections.Generic.IEnumerable(Of DocComponent).GetEnumerator
        ' Returns this same instance, so a second For Each on one object continues from where the
        ' first one stopped.
        Return Me
    End Function

    Public Overridable ReadOnly Property Current As DocComponent Implements System.Collections.Generic.IEnumerator(Of DocComponent).Current
        Get
            Return _currentDocComponent
        End Get
    End Property

    Public Overridable Function GetUnTypedEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Me
    End Function
    Public Overridable ReadOnly Property CurrentObject As Object Implements System.Collections.IEnumerator.Current
        Get
            Return _currentDocComponent
        End Get
    End Property
    Public Overridable Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
        ' Pre-order step: a node that has children moves to its first child.
        If _currentDocComponent IsNot Nothing AndAlso _currentDocComponent.Children.Count > 0 Then
            _currentDocComponent = _currentDocComponent.Children(0)
            Return True
        End If
        If _currentDocComponent IsNot Nothing Then
            Dim ordinalParent As DocComponent = _currentDocComponent.Parent
            Dim ordinalChild As DocComponent = _currentDocComponent
            While ordinalParent IsNot Nothing
                ' IndexOf gives -1 when the child is not in its parent's list, and that case
                ' climbs. With children [A,B,C], B moves on to C, while C climbs to look for its
                ' parent's next sibling.
                Dim _index As Integer = ordinalParent.Children.IndexOf(ordinalChild)
                If _index < ordinalParent.Children.Count - 1 And _index > -1 Then
                    _currentDocComponent = ordinalParent.Children(_index + 1)
                    Return True
                End If
                ordinalChild = ordinalParent
                ordinalParent = ordinalParent.Parent
            End While
        End If
        ' Reached after climbing past the root, or when there is no current node.
        Return False
    End Function

    Public Overridable Sub Reset() Implements System.Collections.IEnumerator.Reset
        Dim Ordinal As DocComponent = _currentDocComponent
        While Ordinal.Parent IsNot Nothing
            Ordinal = Ordinal.Parent
        End While
        ' The position ends at the tree's root, not at the node passed to the constructor.
        _currentDocComponent = Ordinal
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then

            End If


        End If
        Me.disposedValue = True
    End Sub


    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Sub New(ByVal docComponent As DocComponent)
        _currentDocComponent = docComponent
    End Sub
End Class
End Namespace
