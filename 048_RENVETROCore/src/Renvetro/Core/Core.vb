' Holds the core collection types: culture and template lists, a file MRU list, a string-keyed map
' of string lists read from XML, and an exception for a missing view. Templates pairs each add or
' remove with an event, so listeners hear of the change only after the collection already reflects
' it. Groups.Load walks an XmlReader with a shared skip-to-element helper. It turns each child
' element's Key attribute into a dictionary key and the text of that child's own children into the
' list. Keys compare case-insensitively under the current culture, both for lookup and for
' spotting duplicates while loading.
Imports Renvetro.Collections
Imports System.Xml

Namespace Renvetro.Core

    Public Class Culture : Inherits SimpleItem

    End Class

    Public Class Cultures : Inherits Items(Of Culture)


    End Class

    Public Class Templates
        Inherits Collections.Items(Of Template)


        ''' <summary>
        ''' The item is added before the event is raised, so handlers already find the template in
        ''' the collection.
        ''' </summary>
        Public Sub AddAndRegister(ByVal Template As Template)
            Me.Add(Template)
            RaiseEvent RegisterTemplate(Me, New TemplateActionEventArgs(Template))
        End Sub

        ''' <summary>
        ''' Removal happens before the event is raised, so handlers see the collection without the
        ''' template.
        ''' </summary>
        Public Sub RemoveAndUnregister(ByVal Template As Template)
            Me.Remove(Template)
            RaiseEvent UnregisterTemplate(Me, New TemplateActionEventArgs(Template))
        End Sub

        Public Event RegisterTemplate(ByVal sender As Object, ByVal TemplateAction As TemplateActionEventArgs)
        Public Event UnregisterTemplate(ByVal sender As Object, ByVal TemplateAction As TemplateActionEventArgs)

        Public Class TemplateActionEventArgs
            Inherits EventArgs

            Public Template As Template

            Public Sub New(ByVal Template As Template)
                Me.Template = Template
            End Sub

        End Class
    End Class

    Public Class FileMRUList
        Inherits MRUList(Of String)


    End Class

    Public Class Groups
        Inherits Dictionary(Of String, List(Of String))

        ''' <summary>
        ''' Keys are matched case-insensitively, so "Main" and "main" name the same entry.
        ''' </summary>
        Public Sub New()
            MyBase.New(New CaseInsensitiveComparer)
        End Sub

        ''' <summary>
        ''' Concatenates the lists for the given keys in argument order and keeps duplicates. A key
        ''' that is absent makes the indexer throw KeyNotFoundException. For example, keys ("a","b")
        ''' with a=[x] and b=[y,x] give [x,y,x].
        ''' </summary>
        Public Function GetItems(ByVal ParamArray Keys() As String) As List(Of String)
            Dim Items As New List(Of String)
            Dim Key As String
            Dim Item As String

            For Each Key In Keys
                For Each Item In Me(Key)
                    Items.Add(Item)
                Next
            Next

            'Return items in list
            Return Items
        End Function

        ''' <summary>
        ''' Reads one list element and everything inside it, leaving the reader just past its end
        ''' tag. Each child supplies a key from its Key attribute and a list made of the text of its
        ''' own children, so &lt;L&gt;&lt;G
        ''' Key="a"&gt;&lt;i&gt;x&lt;/i&gt;&lt;i&gt;y&lt;/i&gt;&lt;/G&gt;&lt;G
        ''' Key="b"/&gt;&lt;/L&gt; yields a=[x,y] and b=[]. A repeated key, even one differing only
        ''' in case, makes Add throw ArgumentException.
        ''' </summary>
        Public Shared Function Load(ByVal Reader As XmlReader) As Groups
            Dim Bars As New Groups
            Dim StringList As List(Of String)
            Dim Key As String

            'Start reading from within BarList
            MoveToElement(Reader)

            If Not Reader.IsEmptyElement Then
                Reader.ReadStartElement() 'Move into BarList

                'Keep reading until we reach the end of BarList
                While MoveToElement(Reader)
                    StringList = New List(Of String)

                    'Pick up Key attribute
                    Key = Reader.GetAttribute("Key")

                    If Not Reader.IsEmptyElement Then
                        Reader.ReadStartElement()

                        'Read each element into list
                        While MoveToElement(Reader)
                            ' ReadElementString reads a text-only element and moves past its end
                            ' tag, so the next MoveToElement starts at the following sibling.
                            StringList.Add(Reader.ReadElementString())
                        End While
                        Reader.ReadEndElement() 'End of list element

                    Else
                        ' An empty child has no content or end tag, so one Read steps past it and
                        ' the key gets an empty list.
                        Reader.Read()
                    End If

                    'Add string list into bars
                    Bars.Add(Key, StringList)
                End While

                Reader.ReadEndElement() 'End of BarList

            Else
                ' An empty list element has no end tag; one Read moves past it and the result
                ' stays empty.
                Reader.Read()
            End If

            'Return bar list
            Return Bars
        End Function

        ''' <summary>
        ''' Steps past every node that is neither a start tag nor an end tag, returning True on a
        ''' start tag and False on an end tag. If the stream ends first, the loop exits and the
        ''' function returns the default False.
        ''' </summary>
        Private Shared Function MoveToElement(ByVal reader As XmlReader) As Boolean
            With reader
                Do
                    Select Case .NodeType
                        Case XmlNodeType.Element
                            Return True

                        Case XmlNodeType.EndElement
                            Return False
                    End Select
                Loop While .Read()
            End With
        End Function

        Public Class CaseInsensitiveComparer
            Implements IEqualityComparer(Of String)

            Public Overloads Function Equals(ByVal x As String, _
                ByVal y As String) As Boolean Implements System.Collections.Generic.IEqualityComparer(Of String).Equals
                Return String.Equals(x, y, StringComparison.CurrentCultureIgnoreCase)
            End Function

            Public Overloads Function GetHashCode(ByVal obj As String) As Integer Implements System.Collections.Generic.IEqualityComparer(Of String).GetHashCode
                ' Lower-casing before hashing makes keys that differ only in case hash alike,
                ' matching the case-insensitive Equals.
                Return obj.ToLower.GetHashCode
            End Function
        End Class

    End Class

    Public Class ViewNotFoundException
        Inherits ApplicationException

        Public Key As String

        Public Sub New(ByVal Key As String, ByVal InnerException As Exception)
            ' The key is placed in the message and also kept in the Key field for handlers.
            MyBase.New("View '" & Key & "' not found", InnerException)
            Me.Key = Key
        End Sub
    End Class

End Namespace
