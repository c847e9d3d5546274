' Base class for image export providers that implements the IPublishProvider members through
' IExportProvider. It keeps the document, dialog flag, ID and cancel flag in private fields, and
' subclasses set only the ID that PublishProviderCollection looks up by. Export does nothing
' beyond resetting Cancel. The watermark footer and last-rendered node properties hold no state.
Imports System.Drawing.Printing
Public MustInherit Class ImageExportProvider : Implements IExportProvider

    Public Event BeforeShowDialog As IPublishProvider.BeforeShowDialogEventHandler Implements IPublishProvider.BeforeShowDialog
    Public Event ProgressChanged As IPublishProvider.ProgressChangedEventHandler Implements IPublishProvider.ProgressChanged

    Private _document As PublishDocument
    Private _useShowDialog As Boolean
    Private _id As String
    Private _cancel As Boolean
    Private _useFileDialog As Boolean

    Public Sub Export(ByVal fileName As String) Implements IExportProvider.Export
        ' Clears Cancel first so that a cancellation set during an earlier run does not carry into
        ' this call.
        _cancel = False
    End Sub

    Public Property Document() As PublishDocument Implements IPublishProvider.Document
        Get
            Return _document
        End Get
        Set(ByVal Value As PublishDocument)
            _document = Value
        End Set
    End Property

    Public Sub Go(ByVal args() As Object) Implements IPublishProvider.Go
        MsgBox("not implemented")
    End Sub

    ''' <summary>
    ''' Backed by _useShowDialog, not by _useFileDialog.
    ''' </summary>
    Public Property UseDialog() As Boolean Implements IPublishProvider.UseDialog
        Get
            Return _useShowDialog
        End Get
        Set(ByVal Value As Boolean)
            _useShowDialog = Value
        End Set
    End Property

    Public Property ID() As String Implements IPublishProvider.ID
        Get
            Return _id
        End Get
        Set(ByVal Value As String)
            _id = Value
        End Set
    End Property

    Public Property Cancel() As Boolean Implements IPublishProvider.Cancel
        Get
            Return _cancel
        End Get
        Set(ByVal Value As Boolean)
            _cancel = Value
        End Set
    End Property

    ''' <summary>
    ''' Walks the tree depth-first and recurses into every node that implements
    ''' IPublishNodeChildren, but takes no action on any node it visits.
    ''' </summary>
    Private Sub ProcessNodes(ByVal publishNodes As PublishNodeCollection)

        For Each publishNode As PublishNode In publishNodes

            If TypeOf publishNode Is IPublishNodeChildren Then
                ProcessNodes(CType(publishNode, IPublishNodeChildren).Nodes)
            End If

        Next

    End Sub

    ''' <summary>
    ''' The getter always returns Nothing and the setter discards its value, so a footer assigned
    ''' here cannot be read back.
    ''' </summary>
    Public Property WatermarkFooter() As String Implements IPublishProvider.WatermarkFooter
        Get
            Return Nothing
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    ''' <summary>
    ''' This property does not keep a value: reads always return Nothing whatever was assigned.
    ''' </summary>
    Public Property LastNodeRendered() As PublishNode Implements IPublishProvider.LastNodeRendered
        Get
            Return Nothing
        End Get
        Set(value As PublishNode)

        End Set
    End Property

End Class
