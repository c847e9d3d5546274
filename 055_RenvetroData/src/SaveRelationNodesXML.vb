' Persists a relation collection by swapping an XmlElement in its host document for freshly
' serialized XML, and deletes it by detaching that element. After each swap the field follows the
' replacement, so a later Save or Remove acts on the element now in the document.
Imports System.Xml


Public Class SaveRelationNodesXML
    Implements ISaveRelationNodesStrategy

    Dim _xmlElement As XmlElement

    Public Sub New(ByVal xmlElement As XmlElement)
        _xmlElement = xmlElement
    End Sub

    ''' <summary>
    ''' The text is parsed into a separate XmlDocument and then deep-imported, because a node from
    ''' another document cannot be inserted directly. When the element has no parent nothing is
    ''' written, so a Save after Remove has no effect.
    ''' </summary>
    Public Sub Save(ByVal relationNodes As Renvetro.Data.IRelationNodeCollection) Implements ISaveRelationNodesStrategy.Save
        Dim s As String = relationNodes.Serialize()
        Dim doc As New XmlDocument
        doc.LoadXml(s)
        Dim x As System.Xml.XmlElement = doc.DocumentElement
        If _xmlElement.ParentNode IsNot Nothing Then
            Dim xe As System.Xml.XmlElement = _xmlElement.OwnerDocument.ImportNode(x, True)
            _xmlElement.ParentNode.ReplaceChild(xe, _xmlElement)
            _xmlElement = xe
        End If
    End Sub

    ''' <summary>
    ''' Detaching clears the element's ParentNode, so any later Save or Remove through this object
    ''' does nothing.
    ''' </summary>
    Public Sub Remove() Implements ISaveRelationNodesStrategy.Remove
        If _xmlElement.ParentNode IsNot Nothing Then
            _xmlElement.ParentNode.RemoveChild(_xmlElement)
        End If
    End Sub
End Class
