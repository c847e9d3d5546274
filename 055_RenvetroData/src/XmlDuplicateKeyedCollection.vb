' Stores items as child elements of one XML group element, so several items may share an ID.
' Lookup by key turns every matching element into a fresh T, Add and Save append an imported
' serialized copy, and Remove deletes every match. All three use the group element, element name
' and ID attribute name kept by XMLKeyedCollection.
Imports System.Xml

Public Class XMLDuplicateKeyedCollection(Of T As {IDataItem})
    Inherits XMLKeyedCollection(Of T)

    Public Sub New(ByVal xmlGroupElement As XmlElement, ByVal baseName As String)
        MyBase.New(xmlGroupElement, baseName)
    End Sub

    Public Sub New(ByVal xmlGroupElement As XmlElement, ByVal baseName As String, ByVal idAttributeName As String)
        MyBase.New(xmlGroupElement, baseName, idAttributeName)
    End Sub

    Default Public Overridable Shadows ReadOnly Property Items(ByVal key As String) As T()
        Get
            Dim i As Integer = 0
            Dim o As T
            Dim oXmlElement As XmlElement
            Dim oXmlNodeList As XmlNodeList = Me._xmlGroupElement.SelectNodes("./" & Me._baseName & "[@" & Me._IDAttributeName & " = """ & key & """]")
            Dim oItem(oXmlNodeList.Count - 1) As T

            For Each oXmlElement In oXmlNodeList
                o = Activator.CreateInstance(Of T)()
                o.Deserialize(oXmlElement)
                oItem(i) = o
                i += 1
            Next
            Return oItem
        End Get
    End Property

    Public Overrides Sub Add(ByVal item As T)
        Save(item)
    End Sub

    ''' <summary>
    ''' Save always appends and never replaces, so saving the same ID twice leaves two elements.
    ''' ImportNode is needed because the parsed node belongs to a different XmlDocument.
    ''' </summary>
    Public Overrides Sub Save(ByRef item As T)
        Dim oXmlDocument As New XmlDocument

        oXmlDocument.LoadXml(item.Serialize)

        Me._xmlGroupElement.AppendChild(Me._xmlGroupElement.OwnerDocument.ImportNode(oXmlDocument.DocumentElement, True))

    End Sub

    ''' <summary>
    ''' Returns True when at least one element with the key was removed, and False when none
    ''' matched.
    ''' </summary>
    Public Overrides Function Remove(ByVal key As String) As Boolean
        Dim oXmlElement As XmlElement
        Dim res As Boolean
        Dim oXmlNodeList As XmlNodeList = Me._xmlGroupElement.SelectNodes("./" & Me._baseName & "[@" & Me._IDAttributeName & " = """ & key & """]")
        If oXmlNodeList.Count > 0 Then
            For Each oXmlElement In oXmlNodeList
                oXmlElement.ParentNode().RemoveChild(oXmlElement)
            Next
            res = True
        Else
            res = False
        End If
        Return res
    End Function

End Class
