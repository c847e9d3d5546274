' Maps types to writers and serializes any object. WriteObject picks the first registered type
' that the object's runtime type can be assigned to, falling back to a XamlishWriter. Writers that
' recurse receive this instance before use. Output is wrapped in an element named after the
' runtime type, except for ToStringWriter writers. Their bare text is also what lets
' CanWriteToString tell callers that a value fits in an attribute.
Imports System.Xml
Imports System.Collections.Generic

Public Class MasterWriter : Inherits Dictionary(Of Type, IObjectWriter)
    Implements IMasterWriter
    Public DefaultWriter As IObjectWriter
    Public ToStringWriters As New Dictionary(Of Type, IObjectWriter)
    Public Sub New()
        MyBase.New()
        DefaultWriter = New XamlishWriter
        ' Keys are matched by assignability, so List(Of Integer) hits the IList writer; a type
        ' matching several keys gets the first one enumerated.
        Add(GetType(System.Collections.IDictionary), New DictionaryWriter)
        Add(GetType(System.Collections.IList), New ListWriter)
        Add(GetType(Drawing.Font), New FontWriter)
        Dim StringWriter As IObjectWriter = New ToStringWriter
        Add(GetType(Boolean), New Xamlish.BooleanWriter)
        Add(GetType(String), StringWriter)
        Add(GetType(Integer), StringWriter)
        Add(GetType(Long), StringWriter)
        Add(GetType(Single), StringWriter)
        Add(GetType(Double), StringWriter)
        Add(GetType(Date), StringWriter)
    End Sub

    Public Sub WriteObject(ByVal [Object] As Object, ByVal XmlWriter As System.Xml.XmlWriter) Implements IMasterWriter.WriteObject
        Dim Writer As IObjectWriter = DefaultWriter
        Dim Type As Type = [Object].GetType
        'Find Writer for Object
        For Each ObjectWriter As KeyValuePair(Of Type, IObjectWriter) In Me
            If IsTypeOf(Type, ObjectWriter.Key) Then
                Writer = ObjectWriter.Value
                Exit For
            End If
        Next
        ' Writer instances are shared, so the master reference is set on every call rather than
        ' once.
        If TypeOf Writer Is IWriterConsumer Then CType(Writer, IWriterConsumer).MasterWriter = Me

        Dim WriteStartElement As Boolean = Not TypeOf Writer Is ToStringWriter
        If WriteStartElement Then XmlWriter.WriteStartElement(Type.Name)
        Writer.WriteObject([Object], XmlWriter)
        If WriteStartElement Then XmlWriter.WriteEndElement()
    End Sub

    Private Function IsTypeOf(ByVal Type As Type, ByVal IsType As Type) As Boolean
        Return IsType.IsAssignableFrom(Type)
    End Function

    Public Function CanWriteToString(ByVal Type As System.Type) As Boolean Implements IMasterWriter.CanWriteToString
        For Each Key As Type In Keys
            If IsTypeOf(Type, Key) Then
                Return TypeOf Me(Key) Is ToStringWriter
            End If
        Next
        Return False
    End Function
End Class
