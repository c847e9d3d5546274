Imports System.Xml

''' <summary>
''' Builds a plan item from its XML. The element name picks the item class, as in the plan file.
''' </summary>
Public Class DataItemFactory
    Implements IDataItemFactory

    Public Function CreateDataItem(ByVal serializedItem As String) As IDataItem Implements IDataItemFactory.CreateDataItem
        Dim xmlDocument As New XmlDocument
        xmlDocument.XmlResolver = Nothing
        xmlDocument.LoadXml(serializedItem)
        Return CreateDataItem(xmlDocument.DocumentElement)
    End Function

    ''' <summary>
    ''' Nothing for an element that names no plan item. The ID attribute becomes the item's ID.
    ''' </summary>
    Public Function CreateDataItem(ByVal xmlElement As XmlElement) As PlanItem Implements IDataItemFactory.CreateDataItem
        Dim itemType As Type = GetItemType(xmlElement.Name)
        If itemType Is Nothing Then
            Return Nothing
        End If

        Dim item As PlanItem = CType(Activator.CreateInstance(itemType), PlanItem)
        item.Deserialize(xmlElement)
        If xmlElement.HasAttribute("ID") Then
            item.ID = xmlElement.GetAttribute("ID")
        End If
        Return item
    End Function

    Private Shared Function GetItemType(ByVal elementName As String) As Type
        Select Case elementName
            Case "TextItem" : Return GetType(TextItem)
            Case "TopicItem" : Return GetType(TopicItem)
            Case "TableItem" : Return GetType(TableItem)
            Case "ChartItem" : Return GetType(ChartItem)
            Case "OrgChartItem" : Return GetType(OrgChartItem)
            Case "TreeChartItem" : Return GetType(TreeChartItem)
            Case "SectionItem" : Return GetType(Sections.SectionItem)
            Case "TOCSectionItem" : Return GetType(TOCSectionItem)
        End Select
        Return Nothing
    End Function

End Class
