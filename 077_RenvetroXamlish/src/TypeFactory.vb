' Turns an XML element into an object. It finds a type whose simple name matches the element's
' name in the listed assemblies, starting with this one, and delegates to a XamlishReader built
' for that type. Readers are cached per name when CacheServices is on. GetObject leaves the outer
' reader past the element it consumed.
Imports System.Xml
Imports Renvetro.Factory

Public Class TypeFactory : Implements IDependencyFactory
    Public Assemblys As New List(Of Reflection.Assembly)
    Public CacheServices As Boolean = True
    Public Sub New()
        Assemblys.Add(Me.GetType.Assembly)
    End Sub
    Public Sub New(ByVal ParamArray Assemblys() As Reflection.Assembly)
        Me.New()
        For Each Assembly As Reflection.Assembly In Assemblys
            Me.Assemblys.Add(Assembly)
        Next
    End Sub

    Private Function GetService(ByVal Key As String) As XamlishReader
        If CacheServices Then
            ' A Static local in an instance method is per instance, so each factory has its own
            ' cache; a name with no match is cached as Nothing too.
            Static Services As Dictionary(Of String, XamlishReader) = New Dictionary(Of String, XamlishReader)

            If Services.ContainsKey(Key) Then Return Services(Key)
            Dim Service As XamlishReader = GetNewService(Key)
            Services.Add(Key, Service)
            Return Service
        End If
        Return GetNewService(Key)
    End Function
    Private Function GetNewService(ByVal Key As String) As XamlishReader
        For Each Assembly As Reflection.Assembly In Assemblys
            For Each Type As Type In Assembly.GetTypes
                ' Namespaces are ignored: the first type with that name, in assembly order, wins.
                If Type.Name = Key Then
                    Return New XamlishReader(New TypeActivator(Type))
                End If
            Next
        Next
        Return Nothing
    End Function

    Private Shared Function MoveToElement(ByVal reader As XmlReader) As Boolean
        Do
            ' Skips whitespace, comments and other nodes until an element start; stops with False
            ' on an end tag or at end of input.
            Select Case reader.NodeType
                Case System.Xml.XmlNodeType.Element
                    Return True
                Case System.Xml.XmlNodeType.EndElement
                    Return False
            End Select
        Loop While reader.Read
    End Function
#Region "IDependencyFactory"
    Public Function GetObject(ByVal Reader As System.Xml.XmlReader, ByVal Factory As Renvetro.Factory.IFactory) As Object Implements Renvetro.Factory.IDependencyFactory.GetObject
        MoveToElement(Reader)
        ' The subtree reader stops the service from reading past this element.
        Dim SubReader As XmlReader = Reader.ReadSubtree
        SubReader.Read()
        Dim Service As IFactory = GetService(SubReader.Name)
        If Service Is Nothing Then Throw New XmlException("No type named '" & SubReader.Name & "' was found in the searched assemblies.")
        If TypeOf Service Is IDependencyFactory Then
            GetObject = CType(Service, IDependencyFactory).GetObject(SubReader, Factory)
        Else
            GetObject = Service.GetObject(SubReader)
        End If
        ' Closing the subtree reader leaves the outer reader on the element's end; this then moves it on.
        SubReader.Close()
        Reader.Read()
    End Function
#End Region

    Public Function GetObject(ByVal Reader As System.Xml.XmlReader) As Object Implements Renvetro.Factory.IFactory.GetObject
        ' Passes itself as the factory, so nested elements are resolved by the same name lookup.
        Return GetObject(Reader, Me)
    End Function
End Class
