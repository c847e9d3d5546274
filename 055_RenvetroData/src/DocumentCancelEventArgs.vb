' Event data for a document action that handlers can veto by setting Cancel.
Imports System.ComponentModel

Public Class DocumentCancelEventArgs
    Inherits CancelEventArgs

    Public Sub New(action As DocumentAction, document As Object)
        MyBase.New()
        Me._action = action
        Me._document = document
        Me.Cancel = False
    End Sub

    Public ReadOnly Property Action As DocumentAction
        Get
            Return Me._action
        End Get
    End Property
    Private _action As DocumentAction

    Public Property Document As IDocument
        Get
            ' The stored object is cast on read, so a non-IDocument given to the constructor
            ' throws InvalidCastException here.
            Return DirectCast(Me._document, IDocument)
        End Get
        Set(value As IDocument)
            Me._document = value
        End Set
    End Property
    Private _document As Object

End Class
