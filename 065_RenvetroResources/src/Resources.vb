' Combines resource stores into ordered groups and answers every lookup from the first store,
' group by group and store by store, that can satisfy it. The XML methods load the resource stream
' and either read it whole or select the first node matching an XPath expression. When nothing
' matches, a path-not-found error from a store that held the urn is preferred over a plain
' urn-not-found error. GetResourceXmls gathers a reader from every store that succeeds instead of
' stopping at the first.
Imports System.Xml.XPath
Imports System.IO
Imports System.Xml

''' <summary>
''' The outer list order sets priority between groups, and the inner order sets priority within a
''' group.
''' </summary>
Public Class Resources
    Inherits List(Of List(Of IResourceStore))
    Implements IResources

    Public Function GetResourceXml(ByVal Urn As String, Optional ByVal Path As String = Nothing) As System.Xml.XmlReader Implements IResources.GetResourceXml
        Dim ReturnException As ApplicationException = Nothing
        For Each StorageGroup In Me
            For Each ResourceStore In StorageGroup
                Try
                    ' Only the two not-found exceptions are caught. Any other failure, such as
                    ' malformed XML, propagates at once and ends the search.
                    Return GetResourceReader(ResourceStore.GetStream(Urn), Path)
                Catch ex As ResourcePathNotFoundException
                    ' A path error means the urn was found but the XPath missed. It replaces any
                    ' earlier error, so the last such error is the one reported.
                    ReturnException = ex
                Catch ex As ResourceUrnNotFoundException
                    If ReturnException Is Nothing Then ReturnException = ex
                End Try
            Next
        Next
        ' This is reached when there are no stores at all, since every store that runs leaves an
        ' error behind.
        If ReturnException Is Nothing Then ReturnException = New ResourceUrnNotFoundException(Urn)
        Throw ReturnException
    End Function

    Private Shared Function GetResourceReader(ByVal Stream As Stream, Optional ByVal Path As String = Nothing) As XmlReader
        ' CloseInput makes disposing the returned reader close the store's stream.
        If Path Is Nothing Then Return XmlReader.Create(Stream, New XmlReaderSettings With {.CloseInput = True})
        Dim Doc As XPathDocument
        Using Stream
            ' The whole document is loaded into memory and the stream is closed at once, so the
            ' returned reader no longer depends on the store.
            Doc = New XPathDocument(Stream)
        End Using
        Dim Resources As XPathNodeIterator = Doc.CreateNavigator().Select(Path)
        If Resources.MoveNext = True Then
            ' Only the first match is used, even if the XPath selects several nodes.
            Dim ResourceReader As XmlReader = Resources.Current.ReadSubtree
            ' A reader from ReadSubtree starts before the node, so one Read leaves the matched
            ' element as the current node for the caller.
            ResourceReader.Read()
            Return ResourceReader
        Else
            Throw New ResourcePathNotFoundException(Path)
        End If
    End Function

    Public Overloads Function Exists(ByVal Urn As String) As Boolean Implements IResourceStore.Exists
        For Each StorageGroup In Me
            For Each ResourceStore In StorageGroup
                If ResourceStore.Exists(Urn) Then Return True
            Next
        Next
        Return False
    End Function

    Public Overloads Function GetStream(ByVal Urn As String) As System.IO.Stream Implements IResourceStore.GetStream
        For Each StorageGroup In Me
            For Each ResourceStore In StorageGroup
                ' Exists is checked before GetStream so that stores which do not hold the urn are
                ' skipped without relying on their exceptions. For the assembly store this opens
                ' the resource twice.
                If ResourceStore.Exists(Urn) Then Return ResourceStore.GetStream(Urn)
            Next
        Next
        Throw New ResourceUrnNotFoundException(Urn)
    End Function

    Public Function GetUrl(ByVal Urn As String) As String Implements IResourceStore.GetUrl
        For Each StorageGroup In Me
            For Each ResourceStore In StorageGroup
                ' URL lookup asks UrlExists, which can differ from Exists in other stores, and
                ' returns the first store's URL.
                If ResourceStore.UrlExists(Urn) Then Return ResourceStore.GetUrl(Urn)
            Next
        Next
        Throw New ResourceUrnNotFoundException(Urn)
    End Function

    Public Function UrlExists(ByVal Urn As String) As Boolean Implements IResourceStore.UrlExists
        For Each StorageGroup In Me
            For Each ResourceStore In StorageGroup
                If ResourceStore.UrlExists(Urn) Then Return True
            Next
        Next
        Return False
    End Function

    Public Overloads Function GetResourceXmls(ByVal Urn As String, Optional ByVal Path As String = Nothing) As System.Xml.XmlReader() Implements IResources.GetResourceXmls
        Dim ReturnException As ApplicationException = Nothing
        Dim Resources As New Queue(Of XmlReader)
        For Each StorageGroup In Me
            For Each ResourceStore In StorageGroup
                Try
                    ' Every store that holds the urn and matches the path adds one reader, in
                    ' priority order, so duplicates across stores are all returned.
                    Resources.Enqueue(GetResourceReader(ResourceStore.GetStream(Urn), Path))
                Catch ex As ResourcePathNotFoundException
                    ReturnException = ex
                Catch ex As ResourceUrnNotFoundException
                    If ReturnException Is Nothing Then ReturnException = ex
                End Try
            Next
        Next
        ' Errors from other stores are ignored as soon as at least one reader was collected.
        If Resources.Count > 0 Then
            Return Resources.ToArray()
        Else
            Throw ReturnException
        End If
    End Function
End Class
