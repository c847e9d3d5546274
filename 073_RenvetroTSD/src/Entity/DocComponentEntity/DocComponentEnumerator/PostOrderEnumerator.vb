Imports System.Collections
Namespace Entity.DocComponentEntity.DocComponentEnumerator
Public Class PostOrderEnumerator
    Inherits DocComponentEnumerator

    Public Sub New(ByVal docComponent As DocComponent)
        MyBase.New(docComponent)
    End Sub

    ''' <summary>
    ''' Steps back to the previous sibling first, and goes to the last child only when there is no
    ''' earlier sibling. It never climbs to a parent, so it stops at a leaf that is a first child.
    ''' </summary>
    Public Overrides Function MoveNext() As Boolean
        If _currentDocComponent.Parent IsNot Nothing Then
            Dim _index As Integer = _currentDocComponent.Parent.Children.IndexOf(_currentDocComponent)
            If _index > 0 Then
                _currentDocComponent = _currentDocComponent.Parent.Children(_index - 1)
                Return True
            End If
        End If
        If _currentDocComponent.Children.Count > 0 Then
            _currentDocComponent = _currentDocComponent.Children(_currentDocComponent.Children.Count - 1)
            Return True
        End If
        Return False
    End Function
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
