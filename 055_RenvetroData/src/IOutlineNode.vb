Imports Renvetro.Fact

''' <summary>
''' Outline node that is also a fact and can be related to other outline nodes.
''' </summary>
<CLSCompliant(True)> _
Public Interface IOutlineNode
    Inherits IFact, ISetRelation(Of IOutlineNode)

    Property Title() As String
    Property Tag() As Object
    Property Nodes() As IOutlineNodeCollection
    Property DataGroup() As DataGroupEnum
    Property DataItemType() As System.Type
    Property RelationNode() As RelationNode
    Property IsQualified() As Boolean
    ''' <summary>
    ''' Declared ReadOnly, so implementers supply only a getter and callers cannot assign it, unlike
    ''' the other properties here.
    ''' </summary>
    ReadOnly Property LongID() As String
    Property Parent() As IOutlineNode
    Property Checked() As Boolean
    Property RootOutline() As IOutlineNodeCollection
    Property CleanTitle() As String
    Property OutlineNumber() As String

    Function GetDataItem() As IDataItem
    Sub CheckAll()
    Sub UnCheckAll()
    ''' <summary>
    ''' Visitor-pattern entry point that takes an IVisitor.
    ''' </summary>
    Sub Accept(ByVal visitor As IVisitor)

    Function Serialize() As String
    ''' <summary>
    ''' Overload that writes to a stream rather than returning a string. Because the stream is
    ''' passed ByRef, an implementation may replace the caller's stream variable.
    ''' </summary>
    Sub Serialize(ByRef stream As System.IO.Stream)

End Interface
