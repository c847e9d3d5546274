Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Xml.Serialization
''' <summary>
''' Holds one value as text plus its full type name so that GetValueAsObject can rebuild it later.
''' </summary>
Public Class ObjectSerializer
#Region " Private fields "

    Private _value As String
    Private _typeName As String

#End Region

#Region " Constructor "

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Nothing leaves both the value and the type name unset. Booleans are lower-cased and dates
    ''' use the sortable "s" form. Double, Single and Decimal use en-US formatting, so 1.5 is written as
    ''' "1.5" and never as "1,5" under a comma locale.
    ''' </summary>
    Public Sub New(ByVal value As Object)
        If value Is Nothing Then Exit Sub

        ' The type name is stored before conversion because GetValueAsObject picks its read path
        ' from it.
        _typeName = value.GetType.FullName
        Try
            If TypeOf (value) Is Boolean Then
                _value = value.ToString.ToLower
                Exit Sub
            ElseIf TypeOf (value) Is DateTime Then
                _value = CType(value, DateTime).ToString("s")
                Exit Sub
            ElseIf TypeOf (value) Is Double Or TypeOf (value) Is Single Or TypeOf (value) Is Decimal Then
                _value = Convert.ToString(value, New CultureInfo("en-us"))
                Exit Sub
            ElseIf TypeOf (value) Is Styles.StyleFont Then
                _value = SerializeValue(value)
                Exit Sub
            ElseIf TypeOf (value) Is Styles.StyleCollection Then
                _value = SerializeValue(value)
                Exit Sub
            End If

            ' CStr throws for types that have no string conversion, and the Catch below then
            ' stores the value as XML.
            _value = CStr(value)
        Catch ex As Exception
            _value = SerializeValue(value)
        End Try
    End Sub

    Public Sub New(ByVal value As String, ByVal typeName As String)
        _value = value
        _typeName = typeName
    End Sub

#End Region

#Region " Private methods "

    ''' <summary>
    ''' Known primitives get their XML schema names. Any other type uses the last dotted segment in
    ''' lower case, so "System.Double" gives "double", which is the root element XmlSerializer
    ''' writes for a Double.
    ''' </summary>
    Private Function DetermineElementName(ByVal typeName As String) As String
        Select Case typeName.ToLower
            Case "system.boolean", "boolean"
                Return "boolean"
            Case "system.int32", "int"
                Return "int"
            Case "system.string", "string"
                Return "string"
            Case Else
                Dim parts() As String = typeName.Split(".".ToCharArray)
                Return parts(parts.GetUpperBound(0)).ToLower
        End Select
    End Function

#End Region

#Region " Public properties "

    ''' <summary>
    ''' Returns/sets the actual value of content
    ''' </summary>
    <XmlText(GetType(String))> _
    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal Value As String)
            _value = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets a value specifying the fully qualified data type name of the value element's value
    ''' </summary>
    ''' <value>String, a string representing a fully qualified type, for example System.String</value>
    <XmlAttribute("Type")> _
    Public Property TypeName() As String
        Get
            Return _typeName
        End Get
        Set(ByVal Value As String)
            _typeName = Value
        End Set
    End Property

#End Region

#Region " Public methods "

    ''' <summary>
    ''' Strings come back unchanged, with Nothing returned as an empty string. Dates are parsed
    ''' directly. Every other type goes through XmlSerializer.
    ''' </summary>
    Public Function GetValueAsObject() As Object
        If _typeName.ToLower = "system.string" Then
            If _value Is Nothing Then
                Return ""
            Else
                Return _value
            End If
        ElseIf _typeName.ToLower = "system.datetime" Then
            ' Text in the "s" form parses the same way under any current culture.
            Return DateTime.Parse(_value)
        Else
            Return DeserializeValue(GetPreprocessedValue(_value, _typeName), _typeName)
        End If
    End Function

    ''' <summary>
    ''' Bare text such as "3" with type System.Int32 is wrapped as "&lt;int&gt;3&lt;/int&gt;" so
    ''' that XmlSerializer can read it.
    ''' </summary>
    Private Function GetPreprocessedValue(ByVal xmlValue As String, ByVal typeName As String) As String

        If typeName.ToLower = "system.string" Then
            Dim elementName As String = DetermineElementName(_typeName)
            Return "<" & elementName & ">" & _value & "</" & elementName & ">"
        End If

        If xmlValue.StartsWith("&lt;") And _value.EndsWith("&gt;") Or _
           xmlValue.StartsWith("<") And xmlValue.EndsWith(">") Then
            Return xmlValue
        End If

        Dim elementName2 As String = DetermineElementName(_typeName)

        ' XmlSerializer accepts only lower-case "true" and "false". This line also rewrites the
        ' stored value.
        If elementName2 = "boolean" Then _value = _value.ToLower
        Return "<" & elementName2 & ">" & _value & "</" & elementName2 & ">"

    End Function

    Private Function DeserializeValue(ByVal stream As Stream, ByVal typeName As String) As Object
        ' Without an assembly-qualified name, Type.GetType only finds types in mscorlib and the
        ' calling assembly, so the loaded assemblies are searched next, ignoring case.
        Dim foundType As Type = System.Type.GetType(typeName, False)

        If foundType Is Nothing Then

            ' Try to retrieve the type from the current assembly.
            Dim currentAssembly As Assembly = Assembly.GetExecutingAssembly()
            foundType = currentAssembly.GetType(typeName, False, True)

            ' Then search the assemblies of the current application domain.
            For Each asm As Assembly In AppDomain.CurrentDomain.GetAssemblies()
                foundType = asm.GetType(typeName, False, True)
                If foundType IsNot Nothing Then Exit For
            Next
        End If
        Dim serializer As New XmlSerializer(foundType)
        Return serializer.Deserialize(stream)

    End Function

    ''' <summary>
    ''' Deserializes an xml string into an object of the given type.
    ''' </summary>
    ''' <param name="serializedData">xml string to be deserialized</param>
    ''' <param name="typeName">full type name - string</param>
    Private Function DeserializeValue(ByVal serializedData As String, ByVal typeName As String) As Object
        ' The capacity is only a starting size and the stream grows as needed. Position is reset
        ' to 0 before reading, and the writer is closed only after deserialization because closing
        ' it also closes the stream.
        Dim stream As New MemoryStream(serializedData.Length)
        Dim writer As New StreamWriter(stream)
        writer.Write(serializedData)
        writer.Flush()

        writer.BaseStream.Position = 0
        Dim o As Object = DeserializeValue(writer.BaseStream, typeName)

        writer.Close()

        Return o
    End Function

    Private Sub SerializeValue(ByVal value As Object, ByRef stream As Stream)
        Dim serializer As New XmlSerializer(value.GetType)
        Dim ns As New XmlSerializerNamespaces
        ' An empty prefix and namespace pair stops XmlSerializer from adding xsi and xsd
        ' declarations to the root element.
        ns.Add("", "")
        serializer.Serialize(stream, value, ns)
    End Sub

    ''' <summary>
    ''' Returns the XML without its declaration line. If the declaration and the element share one
    ''' line, that line is returned whole.
    ''' </summary>
    Private Function SerializeValue(ByVal value As Object) As String
        Dim stream As Stream = New MemoryStream(1024)
        SerializeValue(value, stream)
        stream.Flush()
        stream.Position = 0

        Dim reader As New StreamReader(stream)
        Dim firstLine As String = reader.ReadLine
        Dim data As String = reader.ReadToEnd

        If Not firstLine.StartsWith("<?xml version=") Then
            Return firstLine & data
        Else
            If data.Length = 0 Then
                Return firstLine
            End If
            Return data
        End If

    End Function

    Public Overloads Overridable Sub Serialize(ByRef stream As Stream)
        Dim serializer As New XmlSerializer([GetType]())
        Dim ns As New XmlSerializerNamespaces
        ns.Add("", "")
        serializer.Serialize(stream, Me, ns)
    End Sub

    ''' <summary>
    ''' Uses the same declaration-stripping rule as SerializeValue, applied to this whole object.
    ''' </summary>
    Public Overloads Overridable Function Serialize() As String

        Dim stream As Stream = New MemoryStream(1024)
        Serialize(stream)
        stream.Flush()
        stream.Position = 0

        Dim reader As New StreamReader(stream)
        Dim firstLine As String = reader.ReadLine
        Dim data As String = reader.ReadToEnd

        If Not firstLine.StartsWith("<?xml version=") Then
            Return firstLine & data
        Else
            If data.Length = 0 Then
                Return firstLine
            End If
            Return data
        End If
    End Function


    ''' <summary>
    ''' Use this method to deserialize an XML into the current object
    ''' </summary>
    ''' <param name="stream">Use a MemoryStream containing serialized XML object to be deserialized in creating a new object</param>
    Public Overloads Overridable Sub Deserialize(ByVal stream As Stream)
        ' XmlSerializer cannot fill an existing instance, so it builds a new one and its public
        ' fields and properties are copied onto Me. Nothing values are skipped, so members missing
        ' from the XML keep their current values.
        Dim deserializer As New XmlSerializer([GetType]())
        Dim serializedObject As Object = deserializer.Deserialize(stream)

        Dim t As Type = Me.GetType

        ' Copy fields from deserialized object into the current one.
        For Each field As System.Reflection.FieldInfo In t.GetFields
            Dim value As Object = field.GetValue(serializedObject)
            If value IsNot Nothing Then field.SetValue(Me, value)
        Next
        ' Copy properties from deserialized object into the current one.
        For Each prop As System.Reflection.PropertyInfo In t.GetProperties
            Dim value As Object = prop.GetValue(serializedObject, Nothing)
            If value IsNot Nothing Then
                prop.SetValue(Me, value, Nothing)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Use this method to deserialize an XML into the current object
    ''' </summary>
    ''' <param name="serializedData">Serialized XML object to be deserialized in creating a new object</param>
    Public Overloads Sub Deserialize(ByVal serializedData As String)
        Dim stream As New MemoryStream(serializedData.Length)
        Dim writer As New StreamWriter(stream)
        writer.Write(serializedData)
        writer.Flush()

        writer.BaseStream.Position = 0
        Deserialize(writer.BaseStream)

        writer.Close()
    End Sub

    ''' <summary>
    ''' Use this method to deserialize an XML into the current object
    ''' </summary>
    ''' <param name="xmlElement">A XmlElement containing serialized XML object to be deserialized in creating a new object</param>
    Public Overloads Sub Deserialize(ByVal xmlElement As System.Xml.XmlElement)
        ' OuterXml includes the element itself, which becomes the root that the serializer reads.
        Dim serializedData As String = xmlElement.OuterXml
        Deserialize(serializedData)
    End Sub

    Private Shared Function SaveStreamToFile(ByVal st As Stream, ByVal path As String) As Boolean
        Dim fs As New FileStream(path, FileMode.Create, FileAccess.Write)
        Dim b As New BinaryReader(st)
        Dim bw As New BinaryWriter(fs)

        st.Position = 0
        For i As Long = 0 To st.Length - 1
            Dim bt As Byte = b.ReadByte
            bw.Write(bt)
        Next
        b.Close()
        bw.Close()
    End Function
#End Region

End Class
