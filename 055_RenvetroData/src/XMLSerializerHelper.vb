''' <summary>
''' Wraps XmlSerializer around a target object of type T. Every Deserialize path, whether from a
''' string, XmlElement, Stream, XmlReader or file, ends in an XmlSerializer built for T and then
''' DeserializeHelper, which adopts the result as the target or merges it into the existing one.
''' Serialize writes the target by its runtime type without the default namespace declarations, and
''' the string form drops the leading XML declaration line.
''' </summary>
Public Class XMLSerializerHelper(Of T)

#Region " New "

    Sub New()

    End Sub

    Sub New(ByVal targetObject As T)

        _targetObject = targetObject

    End Sub

#End Region

#Region " Properties "

    Private _targetObject As T
    Public Property TargetObject() As T
        Get
            Return _targetObject
        End Get
        Set(ByVal Value As T)
            _targetObject = Value
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' The text is written through a StreamWriter into a memory stream and rewound before parsing;
    ''' the length only sizes the initial buffer, which grows as needed. Closing the writer also
    ''' closes the memory stream.
    ''' </summary>
    Public Sub Deserialize(ByVal serializedData As String)

        Dim streamLength As Integer
        streamLength = serializedData.Length
        Dim st As System.IO.Stream = New System.IO.MemoryStream(streamLength)
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(st)
        sw.Write(serializedData)
        sw.Flush()
        sw.BaseStream.Position = 0

        Me.Deserialize(sw.BaseStream)

        sw.Close()

    End Sub

    Public Sub Deserialize(ByVal xmlreader As System.Xml.XmlReader)

        Dim xs As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(T))
        Dim tempObject As Object = xs.Deserialize(xmlreader)
        Me.DeserializeHelper(tempObject)

    End Sub

    Public Sub Deserialize(ByVal xmlElement As System.Xml.XmlElement)

        ' The element is re-parsed from its outer XML text through the string overload.
        Me.Deserialize(xmlElement.OuterXml)

    End Sub

    Public Sub Deserialize(ByVal stream As System.IO.Stream)

        Dim serializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(T))
        Dim tempObject As Object = serializer.Deserialize(stream)
        Me.DeserializeHelper(tempObject)

    End Sub

    Public Sub DeserializeFile(ByVal fileName As String)

        Dim xmlDocument As System.Xml.XmlDocument = New System.Xml.XmlDocument
        ' With no resolver, external resources such as a referenced DTD are not fetched while
        ' loading.
        xmlDocument.XmlResolver = Nothing
        xmlDocument.Load(fileName)

        ' The loaded document is read by the serializer directly through a node reader.
        Deserialize(New System.Xml.XmlNodeReader(xmlDocument))

    End Sub

    ''' <summary>
    ''' With no target yet, the deserialized instance becomes the target. Otherwise each public
    ''' field and readable, writable, non-indexed property of T is copied onto the existing
    ''' target unless its value is Nothing.
    ''' Reference members that came back empty keep their current values, while value-type
    ''' members always overwrite.
    ''' </summary>
    Private Sub DeserializeHelper(ByVal tempObject As Object)

        If _targetObject Is Nothing Then
            _targetObject = tempObject
        Else

            Dim fieldInfo As System.Reflection.FieldInfo
            Dim propertyInfo As System.Reflection.PropertyInfo
            Dim value As Object

            Dim objectType As Type = GetType(T)
            For Each fieldInfo In objectType.GetFields
                value = fieldInfo.GetValue(tempObject)

                If value IsNot Nothing Then
                    fieldInfo.SetValue(_targetObject, value)
                End If

            Next

            For Each propertyInfo In objectType.GetProperties()
                If Not propertyInfo.CanRead OrElse Not propertyInfo.CanWrite OrElse propertyInfo.GetIndexParameters().Length > 0 Then Continue For
                value = propertyInfo.GetValue(tempObject, Nothing)

                If value IsNot Nothing Then
                    propertyInfo.SetValue(_targetObject, value, Nothing)
                End If

            Next

        End If

    End Sub

    Public Overridable Sub Serialize(ByRef stream As System.IO.Stream)

        ' Uses the target's runtime type, so a subclass of T serializes with its own members; a
        ' target must be set before calling.
        Dim serializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(_targetObject.GetType())

        Dim xsns As New System.Xml.Serialization.XmlSerializerNamespaces()
        ' Mapping the empty prefix to the empty namespace keeps XmlSerializer from adding its xsi
        ' and xsd declarations to the root element.
        xsns.Add("", "")

        serializer.Serialize(stream, _targetObject, xsns)

    End Sub

    Public Overridable Function Serialize() As String

        ' The 1024 bytes are only an initial capacity.
        Dim st As System.IO.Stream = New System.IO.MemoryStream(1024)
        Serialize(st)

        st.Flush()
        st.Position = 0

        Dim sr As System.IO.StreamReader = New System.IO.StreamReader(st)
        ' The first line is read apart from the rest. When it is the XML declaration it is
        ' dropped, unless it is the entire output, in which case it is returned. Otherwise the two
        ' parts are joined, and the line break that ReadLine consumed is not restored.
        Dim headerString As String = sr.ReadLine
        Dim serializedData As String = sr.ReadToEnd

        ' <?xml version="1.0" ...?> - header, that is read in sr.ReadLine
        If headerString.StartsWith("<?xml version=") = False Then

            Return headerString & serializedData

        Else

            If serializedData.Length = 0 Then
                Return headerString
            Else

                Return serializedData

            End If

        End If

    End Function

#End Region

#Region " tempMethods "

    Private Function SaveStreamToFile(ByVal st As System.IO.Stream, ByVal path As String) As Boolean

        Dim fs As System.IO.FileStream = New System.IO.FileStream(path, System.IO.FileMode.Create, IO.FileAccess.Write)
        Dim br As System.IO.BinaryReader = New System.IO.BinaryReader(st)
        Dim bw As System.IO.BinaryWriter = New System.IO.BinaryWriter(fs)

        Dim readedByte As Byte

        st.Position = 0
        For i As Long = 0 To st.Length - 1
            readedByte = br.ReadByte
            bw.Write(readedByte)
        Next

        br.Close()
        bw.Close()

    End Function

#End Region

End Class
