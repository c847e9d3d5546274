' Loads, holds and saves a model of actual and planned financial figures as one XML document. Open
' reads a file or stream into an XmlDocument, deserializes its root element into a temporary model
' and takes over that model's two groups; the constructors with an argument call Open. Save turns
' the model into text through Serialize, which drops the XML declaration. It then writes that text
' to the remembered file, a given file or a stream.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

Public Class FinancialsModel

    ''' <summary>
    ''' XmlSerializer writes public fields under their own names, so the document holds Actual and
    ''' Planned elements.
    ''' </summary>
    Public Actual As ActualFinancialsGroup = New ActualFinancialsGroup
    Public Planned As PlannedFinancialsGroup = New PlannedFinancialsGroup


    Public Sub New()
    End Sub
    Public Sub New(ByVal fileName As String)
        Open(fileName)
    End Sub

    Public Sub New(ByVal st As Stream)
        Open(st)
    End Sub


    ''' <summary>
    ''' Only this overload remembers the file name, so a later Save() writes back to it; after
    ''' opening from a stream, Save() does nothing until FileName is set.
    ''' </summary>
    Public Sub Open(ByVal fileName As String)
        _fileName = fileName

        Dim xmlDocument As New XmlDocument
        ' With no resolver, external resources such as DTDs or entities referenced by the document
        ' are not fetched while loading.
        xmlDocument.XmlResolver = Nothing
        xmlDocument.Load(fileName)

        Dim FinancialsModel As FinancialsModel = FinancialsModel.CreateFinancialsModel(xmlDocument.DocumentElement.OuterXml)

        Me.Actual = FinancialsModel.Actual
        Me.Planned = FinancialsModel.Planned

    End Sub

    Public Sub Open(ByVal st As Stream)

        Dim xmlDocument As New XmlDocument
        xmlDocument.XmlResolver = Nothing
        xmlDocument.Load(st)

        Dim FinancialsModel As FinancialsModel = FinancialsModel.CreateFinancialsModel(xmlDocument.DocumentElement.OuterXml)

        Me.Actual = FinancialsModel.Actual
        Me.Planned = FinancialsModel.Planned

    End Sub

    Private _fileName As String

    Public Property FileName() As String
        Get
            Return _fileName
        End Get
        Set(ByVal value As String)
            _fileName = value
        End Set
    End Property

    ''' <summary>
    ''' In VB both Nothing and an empty string compare equal to "", so without a file name this call
    ''' silently writes nothing.
    ''' </summary>
    Public Sub Save()
        If _fileName <> "" Then
            My.Computer.FileSystem.WriteAllText(_fileName, Me.Serialize, False)
        End If
    End Sub

    ''' <summary>
    ''' Overwrites the given file but leaves FileName unchanged.
    ''' </summary>
    Public Sub Save(ByVal fileName As String)

        My.Computer.FileSystem.WriteAllText(fileName, Me.Serialize, False)
    End Sub

    ''' <summary>
    ''' Writes the text as UTF-8 bytes and flushes, but leaves outStream open and positioned after
    ''' the data.
    ''' </summary>
    Public Sub Save(ByVal outStream As Stream)
        Dim Bytes As Byte() = Encoding.UTF8.GetBytes(Me.Serialize)
        Dim ms As New MemoryStream(Bytes)
        ms.WriteTo(outStream)
        outStream.Flush()

    End Sub
    Public Overridable Sub Serialize(ByRef stream As Stream)

        Dim serializer As New XmlSerializer(Me.GetType)

        Dim ns As New XmlSerializerNamespaces
        ns.Add("", "") 'überschreibt xmlns:xsi und xmlns:xsd

        serializer.Serialize(stream, Me, ns)

    End Sub
    Public Overridable Function Serialize() As String
        Dim ImportFilePath As String

        Dim stream As Stream = New MemoryStream(1024)
        Me.Serialize(stream)

        stream.Flush()
        stream.Position = 0

        Dim streamReader As New StreamReader(stream)
        ImportFilePath = streamReader.ReadLine()

        Dim s As String = streamReader.ReadToEnd()
        If Left(ImportFilePath, 14) <> "<?xml version=" Then
            Return ImportFilePath & s

        Else
            If s.Length = 0 Then
                Return (ImportFilePath)
            Else

                Return (s)
            End If
        End If

    End Function


    ''' <summary>
    ''' Flushes the writer and rewinds before parsing, since the text is otherwise still buffered;
    ''' closing the writer afterwards also closes the memory stream.
    ''' </summary>
    Public Shared Function CreateFinancialsModel(ByVal serializedData As String) As FinancialsModel
        Dim stream As Stream = New MemoryStream(Len(serializedData))
        Dim writer As New StreamWriter(stream)
        writer.Write(serializedData)
        writer.Flush()
        writer.BaseStream.Position = 0
        CreateFinancialsModel = FinancialsModel.CreateFinancialsModel(writer.BaseStream)
        writer.Close()
    End Function

    ''' <summary>
    ''' XmlSerializer throws an InvalidOperationException when the root element does not match
    ''' FinancialsModel.
    ''' </summary>
    Public Shared Function CreateFinancialsModel(ByVal stream As Stream) As FinancialsModel
        Dim serializer As New XmlSerializer(GetType(FinancialsModel))


        Dim obj As Object = serializer.Deserialize(stream)
        CreateFinancialsModel = DirectCast(obj, FinancialsModel)

    End Function


End Class
