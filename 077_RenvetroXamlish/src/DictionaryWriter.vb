''' <summary>
''' Writes each entry of an IDictionary through the master writer, which must be set first;
''' MasterWriter.WriteObject sets it before each call. Keys that write as bare text become a Key
''' attribute on an element named after the value's type. Other keys get an Item element that holds
''' a Key element and then the value.
''' </summary>
Public Class DictionaryWriter : Implements IObjectWriter, IWriterConsumer
    Private _MasterWriter As IMasterWriter

    Public Sub WriteObject(ByVal [Object] As Object, ByVal XmlWriter As System.Xml.XmlWriter) Implements IObjectWriter.WriteObject
        For Each KeyValue As DictionaryEntry In CType([Object], System.Collections.IDictionary)
            ' The Key attribute form needs text output, so the key's writer decides the layout,
            ' not the value's.
            If _MasterWriter.CanWriteToString(KeyValue.Key.GetType) Then
                ' For example, the entry "a" to 5 gives an Int32 element with Key="a" and text 5.
                XmlWriter.WriteStartElement(KeyValue.Value.GetType.Name)
                XmlWriter.WriteStartAttribute("Key")
                _MasterWriter.WriteObject(KeyValue.Key, XmlWriter)
                XmlWriter.WriteEndAttribute()
                If _MasterWriter.CanWriteToString(KeyValue.Value.GetType) Then
                    _MasterWriter.WriteObject(KeyValue.Value, XmlWriter)
                Else
                    ' The master writer wraps the value in an element named after its type, as this
                    ' one is: only that element's attributes and content are copied into it.
                    Dim Value As New System.Xml.XmlDocument
                    Using ValueWriter As System.Xml.XmlWriter = Value.CreateNavigator.AppendChild
                        _MasterWriter.WriteObject(KeyValue.Value, ValueWriter)
                    End Using
                    For Each Attribute As System.Xml.XmlAttribute In Value.DocumentElement.Attributes
                        ' The entry element already carries a Key attribute, so one copied from
                        ' the value would repeat it.
                        If Attribute.Name <> "Key" Then Attribute.WriteTo(XmlWriter)
                    Next
                    Value.DocumentElement.WriteContentTo(XmlWriter)
                End If
                XmlWriter.WriteEndElement()
            Else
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
