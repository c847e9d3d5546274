Imports Renvetro.Fact

''' <summary>
''' Outline node that is also a fact and can be related to other outline nodes.
''' </summary>
<CLSCompliant(True)> _
Public Interface IOutlineNode
    Inherits IFact, ISetRelation(Of IOutlineNode)

    Function GetDataItem() As IDataItem
    Sub CheckAll()
    Sub UnCheckAll()
    Sub Accept(ByVal visitor As IVisitor)

    Function Serialize() As String
    Sub Serialize(ByRef stream As System.IO.Stream)

End Interface
