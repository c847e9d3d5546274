''' <summary>
''' Keyed collections of data groups and data types, where each group is a list of types. Each level
''' can build an outline node collection for a content model. It turns type ids into DataGroupEnum
''' filters and merges several of them into a DataGroupsUnion. It then passes the selected data to
''' DataTypes.CreateOutlineNodeCollection, which builds the nodes through an OutlineFactory bound to
''' the "PlanSettings" setting group. DataType also carries per-type capability flags that default
''' to permissive values.
''' </summary>
Public Class DataGroups
    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, DataGroup)

    ''' <summary>
    ''' Groups are keyed by Id, so adding two groups with the same Id makes KeyedCollection throw
    ''' ArgumentException.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As DataGroup) As String
        Return item.Id
    End Function

    ''' <summary>
    ''' Flattens all groups into one list in first-seen order. DataType does not override Equals, so
    ''' Contains compares references: a type shared by two groups appears once only if both groups
    ''' hold the same instance.
    ''' </summary>
    Public Function GetAllTypes() As List(Of DataType)
        Dim types As New List(Of DataType)
        For Each group As DataGroup In Me
            For Each type As DataType In group
                If types.Contains(type) = False Then types.Add(type)
            Next
        Next
        Return types
    End Function

    Public Function CreateOutlineNodeCollection(ByVal ContentModel As Renvetro.Data.ContentModel) As Renvetro.Data.IOutlineNodeCollection
        Dim types As List(Of DataType) = GetAllTypes()
        ' An upper bound of Count - 1 gives exactly Count slots. With no types the bound is -1,
        ' which gives an empty array and an empty union.
        Dim groups As Renvetro.Data.DataGroupEnum() = _
                New Renvetro.Data.DataGroupEnum(types.Count - 1) {}
        Dim i As Integer = 0
        For Each t As DataType In types
            groups(i) = New Renvetro.Data.DataGroupEnum(t.Id)
            i += 1
        Next
        ' The union has one DataGroupEnum per distinct type and the fixed id "DataGroupTypes", so
        ' the outline covers every type across all groups.
        Dim DataGroup As New Renvetro.Data.DataGroupsUnion(groups, "DataGroupTypes", "All types found in all groups")
        Return Renvetro.Document.DataTypes.CreateOutlineNodeCollection(ContentModel, ContentModel.Data.DataGroups(DataGroup))
    End Function
End Class

Public Class DataGroup
    Inherits List(Of DataType)

    Public Id As String
    Public Name As String
    Public SmallImage As System.Drawing.Image
    Public Function GetOutlineNodes(ByVal ContentModel As Renvetro.Data.ContentModel) As Renvetro.Data.IOutlineNodeCollection
        ' After the loop, i equals Count, so the check below sees how many types this group holds.
        Dim groups As Renvetro.Data.DataGroupEnum() = New Renvetro.Data.DataGroupEnum(Count - 1) {}
        Dim i As Integer = 0
        For Each d As DataType In Me
            groups(i) = New Renvetro.Data.DataGroupEnum(d.Id)
            i += 1
        Next
        ' With exactly one type, that type's Id selects the data directly and no union is built.
        ' An empty group (i = 0) falls through to a union with no members.
        If i = 1 Then Return Renvetro.Document.DataTypes.CreateOutlineNodeCollection(ContentModel, ContentModel.Data.DataGroups(Me.Item(0).Id))
        Dim DataGroup As New Renvetro.Data.DataGroupsUnion(groups, Me.Id, Me.Name)
        Return Renvetro.Document.DataTypes.CreateOutlineNodeCollection(ContentModel, ContentModel.Data.DataGroups(DataGroup))
    End Function
End Class

Public Class DataTypes
    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, DataType)

    Protected Overrides Function GetKeyForItem(ByVal item As DataType) As String
        Return item.Id
    End Function

    Public Shared Function CreateOutlineNodeCollection(ByVal ContentModel As Renvetro.Data.ContentModel, ByVal DataGroup As Renvetro.Data.IDataItemCollection) As Renvetro.Data.IOutlineNodeCollection
        ' Every outline built here uses the "PlanSettings" setting group, whatever data collection
        ' is passed in.
        Dim factory As New Renvetro.Data.OutlineFactory(Of Renvetro.Data.OutlineNode)(ContentModel, DataGroup, ContentModel.Data.SettingGroups.Item("PlanSettings"))
        Dim nodes As Renvetro.Data.IOutlineNodeCollection = factory.CreateNodeCollection()
        ' Sorting by title is switched on after the factory has filled the collection.
        nodes.IsSortedByTitle = True
        Return nodes
    End Function
End Class

Public Class DataType
    ''' <summary>
    ''' Every capability flag starts True except CanBecomeUserAdded, so a new type can be moved,
    ''' nested, inserted, created and deleted until told otherwise.
    ''' </summary>
    Public Sub New()
        Me.CanMove = True
        Me.CanContainChildren = True
        Me.CanBeInserted = True
        Me.CanBeCreated = True
        Me.CanDelete = True
        Me.CanBecomeUserAdded = False
    End Sub

    Public Id As String
    Public Name As String
    Public Plural As String
    Public SmallImage As System.Drawing.Image
    Public LargeImage As System.Drawing.Image
    Public CanMove As Boolean
    Public CanContainChildren As Boolean
    Public CanBeInserted As Boolean
    Public CanBeCreated As Boolean
    Public CanDelete As Boolean
    Public CanBecomeUserAdded As Boolean

    Public Function GetOutlineNodes(ByVal ContentModel As Renvetro.Data.ContentModel) As Renvetro.Data.IOutlineNodeCollection
        ' Selects only this type's data through a single-id DataGroupEnum, with no union.
        Return Renvetro.Document.DataTypes.CreateOutlineNodeCollection(ContentModel, ContentModel.Data.DataGroups(New Renvetro.Data.DataGroupEnum(Me.Id)))
    End Function
End Class
