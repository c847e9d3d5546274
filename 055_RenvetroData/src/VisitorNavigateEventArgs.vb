' Cancelable arguments for navigating to an outline node. Cancel starts False, the node comes from
' the constructor, and EditorView, typed Object, stays Nothing until something assigns it.
Imports System.ComponentModel


<CLSCompliant(True)> _
Public Class VisitorNavigateEventArgs
    Inherits CancelEventArgs

    Dim _editorView As Object
    Dim _node As IOutlineNode


    Sub New(ByVal node As IOutlineNode)
        MyBase.New(False)
        Me.Node = node
    End Sub

#Region "Public Properties"
    Public Property EditorView() As Object
        Get
            Return _editorView
        End Get
        Set(ByVal value As Object)
            _editorView = value
        End Set
    End Property
    Public Property Node() As IOutlineNode

        Get
            Return _node
        End Get
        Set(ByVal Value As IOutlineNode)
            _node = Value
        End Set
    End Property
#End Region

End Class
