Public Class DictionaryWriter : Implements IObjectWriter, IWriterConsumer
    Private _MasterWriter As IMasterWriter

    Public Sub WriteObject(ByVal [Object] As Object, ByVal XmlWriter As System.Xml.XmlWriter) Implements IObjectWriter.WriteObject
        For Each KeyValue As DictionaryEntry In CType([Object], System.Collections.IDictionary)
            ' A key that can be written as text becomes a Key attribute on an element named after
            ' the value's runtime type.
            If _MasterWriter.CanWriteToString(KeyValue.Key.GetType) Then
                XmlWriter.WriteStartElement(KeyValue.Value.GetType.Name)
                XmlWriter.WriteStartAttribute("Key")
                _MasterWriter.WriteObject(KeyValue.Key, XmlWriter)
                XmlWriter.WriteEndAttribute()
                XmlWriter.WriteEndElement()
            Else
                ' Any other key is written as Item, containing a Key element followed by the
                ' value's own element.
                XmlWriter.WriteStartElement("Item")
                XmlWriter.WriteStartElement("Key")
                _MasterWriter.WriteObject(KeyValue.Key, XmlWriter)
                XmlWriter.WriteEndElement()
                _MasterWriter.WriteObject(KeyValue.Value, XmlWriter)
                XmlWriter.WriteEndElement()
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
