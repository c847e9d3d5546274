''' <summary>
''' Abstract base for factories that turn data items into publish nodes and apply section
''' properties. A factory is identified by the ID given to its constructor, which
''' PublishNodeFactoryCollection uses as its key.
''' </summary>
Public MustInherit Class PublishNodeFactory
    Implements IPublishNodeFactory

    Private _id As String
    Public MustOverride Function CreatePublishNode(ByVal item As Data.IDataItem) As PublishNode Implements IPublishNodeFactory.CreatePublishNode
    Public MustOverride Sub ApplySectionProperties(ByVal node As PublishSectionNode) Implements IPublishNodeFactory.ApplySectionProperties

    Public Sub New(ByVal id As String)
        Me.ID = id
    End Sub
    ''' <summary>
    ''' Defaults to False. Only the subclasses decide how it affects the nodes they create.
    ''' </summary>
    Public Property IncludeSerializedDataItem() As Boolean = False
    Public Property ID() As String Implements IPublishNodeFactory.ID
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property
End Class
