' Abstract base for a content model that owns one Data instance, the outline groups, the document
' collection and the expert model. Subclasses supply the open methods that take a hydration flag,
' handle the document and cancel events coming from the owned DocumentCollection, and populate
' outlines and the expert model. Data is built with a reference back to this model, so its
' serializer can read the first document's product. Other objects can broadcast changes through
' OnUpdate, which re-raises them as this model's single Update event.
Imports Renvetro.Expert

Public MustInherit Class ContentModel

    Sub New()
    End Sub

    '- This event is raised after something updates a property in the model
    Public Event Update(ByVal sender As Object, ByVal e As NotifyObserverEventArgs)

    Public MustOverride Sub NotifyDocumentCancelEvent(ByVal sender As Object, ByVal e As DocumentCancelEventArgs) Handles _documents.DocumentCancelEvent
    Public MustOverride Sub NotifyDocumentEvent(ByVal Sender As Object, ByVal e As DocumentEventArgs) Handles _documents.DocumentEvent

    Public MustOverride Function OpenDocumentInfo(ByVal st As System.IO.Stream) As IDocumentInfo
    Public MustOverride Function OpenDocumentInfo(ByVal fileName As String) As IDocumentInfo
    Public MustOverride Function OpenDocument(ByVal fileName As String, ByVal fullHydration As Boolean) As IDocument
    Public MustOverride Function OpenDocument(ByVal st As System.IO.Stream, ByVal fullHydration As Boolean) As IDocument

    '- These are the methods called to populate models
    Public MustOverride Sub InitializeOutlines()
    Public MustOverride Sub InitializeExpertModel()

    ''' <summary>
    ''' The one-argument open methods pass straight to the document collection; overloads with
    ''' fullHydration are left entirely to subclasses.
    ''' </summary>
    Public Overridable Function OpenDocument(ByVal fileName As String) As IDocument
        Return Documents.Open(fileName)
    End Function

    Public Overridable Function OpenDocument(ByVal st As System.IO.Stream) As IDocument
        Return Documents.Open(st)
    End Function

    ''' <summary>
    ''' The field initializer passes Me, so the Data object and this model refer to each other from
    ''' construction onward.
    ''' </summary>
    Private _data As Data = New Data(Me)
    Public Property Data() As Data
        Get
            Return _data
        End Get
        Set(ByVal value As Data)
            _data = value
        End Set
    End Property

    Private _outlineGroups As New OutlineGroupCollection(Me)
    Public Property OutlineGroups() As OutlineGroupCollection
        Get
            Return _outlineGroups
        End Get
        Set(ByVal value As OutlineGroupCollection)
            _outlineGroups = value
        End Set
    End Property

    ''' <summary>
    ''' Because the field is WithEvents, setting Documents to a new collection unhooks handlers from
    ''' the old one and hooks them to the new one.
    ''' </summary>
    WithEvents _documents As New DocumentCollection
    Public Property Documents() As DocumentCollection
        Get
            Return _documents
        End Get
        Set(ByVal value As DocumentCollection)
            _documents = value
        End Set
    End Property

    '- Expert Model
    Private _expertModel As ExpertModel
    Public Property ExpertModel() As ExpertModel
        Get
            Return _expertModel
        End Get
        Set(ByVal value As ExpertModel)
            _expertModel = value
        End Set
    End Property

    ''' <summary>
    ''' Lets any object raise this model's Update event, passing its own sender and arguments
    ''' through unchanged.
    ''' </summary>
    Public Sub OnUpdate(ByVal sender As Object, ByVal e As NotifyObserverEventArgs)
        RaiseEvent Update(sender, e)
    End Sub

    ''' <summary>
    ''' Its signature matches Data's AfterMerge event, so a subclass can attach it to that event.
    ''' </summary>
    Public MustOverride Sub NotifyAfterMerge(ByVal sender As Object, ByVal e As AfterMergeEventArgs)
End Class
