' Builds data items from serialized text, or a PlanItem from an XML element.
Imports System.Xml


Public Interface IDataItemFactory
    Function CreateDataItem(ByVal serializedItem As String) As IDataItem
    Function CreateDataItem(ByVal xmlElement As XmlElement) As PlanItem
End Interface
