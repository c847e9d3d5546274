''' <summary>
''' Event data reporting a document action that has already happened; the document is stored typed,
''' so reading Document needs no cast, unlike the cancellable variant.
''' </summary>
Public Class DocumentEventArgs
    Inherits EventArgs

    Public Sub New(action As DocumentAction, document As IDocument)
        MyBase.New()
        Me._action = action
        Me._document = document

    End Sub

    Public ReadOnly Property Action As DocumentAction
        Get
            Return Me._action
        End Get
    End Property
    Private _action As DocumentAction

    Public Property Document As IDocument
        Get
            Return Me._document
        End Get
        Set(value As IDocument)
            Me._document = value
        End Set
    End Property
    Private _document As IDocument

End Class
