' Keeps the open documents and re-raises each one's events as its own, with the collection as
' sender, so listeners subscribe once rather than per document. Opening tries the registered
' document types in order through reflection until a constructor succeeds. Add, RemoveItem and
' Close keep the event subscriptions in step with membership.
Imports System.Collections.ObjectModel

Public Class DocumentCollection
    Inherits Collection(Of IDocument)

    Public Sub New()
        MyBase.New()
        ' The default list registers only XMLDataDocument, the single type Open tries.
        Me.DocTypes.Add(GetType(XMLDataDocument))
    End Sub

    Public Sub New(docTypes As Collection(Of Type))
        Me.New()
        ' Nothing keeps the default list; any other list replaces it, so XMLDataDocument is tried
        ' only if that list includes it.
        If docTypes Is Nothing = False Then
            Me.DocTypes = docTypes
        End If
    End Sub

    Public Sub Save()

        For Each doc In Me

            doc.Save()

        Next

    End Sub

    Public Event DocumentCancelEvent As DocumentCancelEventHandler
    Public Event DocumentEvent As DocumentEventHandler


    Private Sub NotifyDocumentCancelEvent(sender As Object, e As DocumentCancelEventArgs)
        ' The document's own sender is dropped; handlers find the document in e.Document.
        RaiseEvent DocumentCancelEvent(Me, e)

    End Sub
    Private Sub NotifyDocumentEvent(sender As Object, e As DocumentEventArgs)
        RaiseEvent DocumentEvent(Me, e)

    End Sub

    Public Sub Close()

        ' Each document's Close runs even if a handler cancels it, and the collection still
        ' unhooks and drops that document.
        For Each doc In Me

            doc.Close()

            RemoveHandler doc.DocumentEvent, AddressOf Me.NotifyDocumentEvent
            RemoveHandler doc.DocumentCancelEvent, AddressOf Me.NotifyDocumentCancelEvent

        Next

        ' ClearItems bypasses RemoveItem, which is why the loop above unhooks the handlers itself.
        MyBase.ClearItems()

    End Sub

    ''' <summary>
    ''' Overloads hides the base Add with the same signature, so an Add made through a Collection(Of
    ''' IDocument) or IList reference skips this event wiring.
    ''' </summary>
    Public Overloads Sub Add(item As IDocument)

        ' Removing first leaves exactly one subscription when the same document is added twice.
        RemoveHandler item.DocumentEvent, AddressOf Me.NotifyDocumentEvent
        AddHandler item.DocumentEvent, AddressOf Me.NotifyDocumentEvent

        RemoveHandler item.DocumentCancelEvent, AddressOf Me.NotifyDocumentCancelEvent
        AddHandler item.DocumentCancelEvent, AddressOf Me.NotifyDocumentCancelEvent

        MyBase.Add(item)

    End Sub

    Protected Overrides Sub RemoveItem(index As Integer)
        ' Handlers are detached before the base removal, while Me(index) still refers to the
        ' document.
        RemoveHandler Me(index).DocumentEvent, AddressOf Me.NotifyDocumentEvent
        RemoveHandler Me(index).DocumentCancelEvent, AddressOf Me.NotifyDocumentCancelEvent
        MyBase.RemoveItem(index)
    End Sub

    Public Function Open(fileName As String) As IDocument

        ' The file name is each type's only constructor argument; any exception, from a missing
        ' constructor or a failed load, moves on to the next type, and Nothing comes back if none
        ' succeeds.
        For Each doctype In DocTypes
            Try
                Dim args As Object() = New Object(0) {}
                args(0) = fileName


                Dim xmldoc As IDocument = DirectCast(Activator.CreateInstance(doctype, args), IDocument)

                ' Add runs after construction, so an AfterOpen raised inside the constructor is
                ' not relayed by the collection.
                Me.Add(xmldoc)

                Return xmldoc

            Catch ex As Exception

            End Try
        Next

        Return Nothing
    End Function
    Public Function Open(st As System.IO.Stream) As IDocument

        ' A type that fails after reading part of the stream leaves its position advanced for the
        ' next type tried.
        For Each doctype In DocTypes
            Try
                Dim args As Object() = New Object(0) {}
                args(0) = st


                Dim xmldoc As IDocument = DirectCast(Activator.CreateInstance(doctype, args), IDocument)

                Me.Add(xmldoc)

                Return xmldoc

            Catch ex As Exception

            End Try
        Next

        Return Nothing

    End Function
    ''' <summary>
    ''' Ignores DocTypes: a type not implementing IDocument, or one whose constructor throws, yields
    ''' False.
    ''' </summary>
    Public Function Open(fileName As String, docType As Type) As Boolean

        Try
            If GetType(IDocument).IsAssignableFrom(docType) Then
                Dim args As Object() = New Object(0) {}
                args(0) = fileName

                Dim xmldoc As IDocument = DirectCast(Activator.CreateInstance(docType, args), IDocument)

                Me.Add(xmldoc)

                Return True
            End If

            Return False

        Catch ex As Exception
            Return False
        End Try

    End Function


    Public Property DocTypes As Collection(Of Type)
        Get
            Return _docTypes
        End Get
        Set(value As Collection(Of Type))
            _docTypes = value
        End Set
    End Property
    Private _docTypes As New Collection(Of Type)
End Class
