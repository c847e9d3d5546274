''' <summary>
''' Writes each IList item in order through the master writer, which must be set beforehand.
''' </summary>
Public Class ListWriter : Implements IObjectWriter, IWriterConsumer
    Private _MasterWriter As IMasterWriter

    Public Sub WriteObject(ByVal [Object] As Object, ByVal XmlWriter As System.Xml.XmlWriter) Implements IObjectWriter.WriteObject
        For Each Item As Object In CType([Object], System.Collections.IList)
            ' Bare-text items get their own Item element, or adjacent ones such as 1 and 2 would
            ' merge into the text 12; other items already come wrapped in a type-named element.
            If _MasterWriter.CanWriteToString(Item.GetType) Then
                XmlWriter.WriteStartElement("Item")
                _MasterWriter.WriteObject(Item, XmlWriter)
                XmlWriter.WriteEndElement()
            Else
                _MasterWriter.WriteObject(Item, XmlWriter)
            End If
        Next
    End Sub

    Public Property MasterWriter() As IMasterWriter Implements IWriterConsumer.MasterWriter
        Get
            Return _MasterWriter
        End Get
        Set(ByVal value As IMasterWriter)
            _MasterWriter = value
        End Set
    End Property
End Class
