Imports Renvetro.Data
Imports Renvetro.Fact

''' <summary>
''' Report of one outline item and everything beneath it, found in the current outline by ItemId,
''' a long ID such as "Sections/Finance".
''' </summary>
Public Class ItemReport
    Implements IReport

    ''' <summary>
    ''' ParseLongID splits this into the group and the ID that are used for the outline lookup.
    ''' </summary>
    Public ItemId As String

    Public Function GetOutline(ByVal Document As Document.IDocument) As IOutlineNodeCollection Implements IReport.GetOutline
        Dim outline As New OutlineNodeCollection(Of OutlineNode)
        Dim id As New ParseLongID(ItemId)
        ' The result is cast to OutlineNode, so a node of another type would throw here.
        Dim node As OutlineNode = CType(Document.CurrentOutline.SelectSingleNode(id.ID, id.GroupID), OutlineNode)
        ' An item that is not found leaves the collection empty, so the report has no nodes and no
        ' error is raised.
        If node IsNot Nothing Then
            outline.Add(node)
        End If
        ' The one-item outline passes through FilterOutlineNodes, and the report shows the nodes
        ' left after filtering.
        Return New FilterOutlineNodes(outline).OutlineNodes
    End Function

    Private _Name As String
    Public Property Name() As String Implements IReport.Name
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Private _Description As String
    Public Property Description() As String Implements IReport.Description
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Private _Key As String
    Public Property Key() As String Implements IReport.Key
        Get
            Return _Key
        End Get
        Set(ByVal value As String)
            _Key = value
        End Set
    End Property

    ''' <summary>
    ''' A report is enabled unless it is set otherwise.
    ''' </summary>
    Private _Enabled As Boolean = True
    Public Property Enabled() As Boolean Implements IReport.Enabled
        Get
            Return _Enabled
        End Get
        Set(ByVal value As Boolean)
            _Enabled = value
        End Set
    End Property
End Class
