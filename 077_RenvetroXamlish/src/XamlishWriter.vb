''' <summary>
''' Default writer for objects with no registered writer. It records public instance fields, then
''' public properties that can be both read and written and take no index. Values that write as bare
''' text become attributes. Others are held back and written afterwards as child elements named
''' Type.Member, since attributes must come before content. Members holding Nothing are left out
''' entirely.
''' </summary>
Public Class XamlishWriter
    Implements IObjectWriter, IWriterConsumer

    Private _MasterWriter As IMasterWriter

    Public Sub WriteObject(ByVal [Object] As Object, ByVal XmlWriter As System.Xml.XmlWriter) Implements IObjectWriter.WriteObject
        ' This is the runtime type name, so a subclass prefixes its members with its own name.
        Dim Name As String = [Object].GetType.Name
        Dim Elements As New Dictionary(Of String, Object)
        For Each Field As System.Reflection.FieldInfo In [Object].GetType.GetFields
            If Not Field.IsStatic Then
                Dim FieldValue As Object = Field.GetValue([Object])
                If FieldValue IsNot Nothing Then
                    If _MasterWriter.CanWriteToString(FieldValue.GetType) Then
                        XmlWriter.WriteStartAttribute(Field.Name)
                        _MasterWriter.WriteObject(FieldValue, XmlWriter)
                        XmlWriter.WriteEndAttribute()
                    Else
                        Elements.Add(Field.Name, FieldValue)
                    End If
                End If
            End If
        Next

        For Each Prop As System.Reflection.PropertyInfo In [Object].GetType.GetProperties
            ' A read-only property such as a list's Count is skipped, and so is any indexer.
            If Prop.CanWrite AndAlso Prop.CanRead AndAlso Prop.GetIndexParameters.Length = 0 Then
                Dim FieldValue As Object = Prop.GetValue([Object], Nothing)
                If FieldValue IsNot Nothing Then
                    If _MasterWriter.CanWriteToString(FieldValue.GetType) Then
                        XmlWriter.WriteStartAttribute(Prop.Name)
                        _MasterWriter.WriteObject(FieldValue, XmlWriter)
                        XmlWriter.WriteEndAttribute()
                    Else
                        Elements.Add(Prop.Name, FieldValue)
                    End If
                End If
            End If
        Next
        For Each Element As KeyValuePair(Of String, Object) In Elements
            ' For example, a field Address on a Person yields Person.Address, which contains the
            ' master writer's own Address element.
            XmlWriter.WriteStartElement(Name & "." & Element.Key)
            _MasterWriter.WriteObject(Element.Value, XmlWriter)
            XmlWriter.WriteEndElement()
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
