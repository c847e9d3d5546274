' Wraps an XmlDocument loaded from a file or stream and reports its lifecycle through two events.
' Close and each Save first raise a cancellable Before event and stop when a handler sets Cancel,
' then act and raise the matching After event. The header properties read and write attributes on
' the root element, so they need a loaded document that has a root.
Imports System.Xml
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.IO

Public Class XMLDataDocument
    Implements IDocument
    Public Event DocumentEvent As DocumentEventHandler Implements IDocument.DocumentEvent
    Public Event DocumentCancelEvent As DocumentCancelEventHandler Implements IDocument.DocumentCancelEvent

    Public Sub New()
        ' Raised during construction, before any caller can subscribe, so only an override of
        ' OnDocumentEvent sees it; the document stays Nothing.
        Me.OnDocumentEvent(Me, New DocumentEventArgs(DocumentAction.AfterOpen, Me))
    End Sub

    Public Sub New(fileName As String)
        ' Load errors leave the constructor, which is how DocumentCollection.Open learns to try
        ' its next type.
        Me.Open(fileName)
    End Sub
    Public Sub New(st As System.IO.Stream)
        Me.Open(st)
    End Sub

    Public Sub Open(fileName As String) Implements IDocument.Open

        ' Set before loading, so if Load throws on an already open document, FileName names the
        ' new file while Document still holds the old XML.
        Me._fileName = fileName


        Dim xmldoc As New XmlDocument
        ' Without a resolver, external DTDs and entities are not fetched while loading.
        xmldoc.XmlResolver = Nothing

        xmldoc.Load(fileName)

        Me.Document = xmldoc

        Me.OnDocumentEvent(Me, New DocumentEventArgs(DocumentAction.AfterOpen, Me))

    End Sub
    ''' <summary>
    ''' FileName is left unchanged here, so after a stream open the parameterless Save writes to
    ''' whatever file was set before, or nowhere.
    ''' </summary>
    Public Sub Open(st As System.IO.Stream) Implements IDocument.Open

        Dim xmldoc As New XmlDocument
        xmldoc.XmlResolver = Nothing

        xmldoc.Load(st)

        Me.Document = xmldoc

        Me.OnDocumentEvent(Me, New DocumentEventArgs(DocumentAction.AfterOpen, Me))
    End Sub
    Public Sub Close() Implements IDocument.Close

        Dim canceleventargs As New DocumentCancelEventArgs(DocumentAction.BeforeClose, Me)
        Me.OnDocumentCancelEvent(Me, canceleventargs)

        ' A cancelled close keeps the XML loaded and raises no AfterClose.
        If canceleventargs.Cancel Then Exit Sub

        ' From here Save and the header properties throw NullReferenceException until Open loads
        ' again.
        Me._document = Nothing
        Me.OnDocumentEvent(Me, New DocumentEventArgs(DocumentAction.AfterClose, Me))

    End Sub

    Public Overridable Property Document As Object Implements IDocument.Document
        Get
            Return Me._document
        End Get
        Set(value As Object)
            ' Any value other than an XmlDocument or Nothing throws InvalidCastException.
            Me._document = DirectCast(value, XmlDocument)

        End Set
    End Property
    ''' <summary>
    ''' Friend, so code in this assembly can reach the XmlDocument without going through an override
    ''' of Document.
    ''' </summary>
    Friend _document As XmlDocument

    Public Property FileName As String Implements IDocument.FileName
        Get
            Return Me._fileName
        End Get
        Set(value As String)
            Me._fileName = value
        End Set
    End Property
    Private _fileName As String


    Public Sub Save() Implements IDocument.Save

        Dim canceleventargs As New DocumentCancelEventArgs(DocumentAction.BeforeSave, Me)
        Me.OnDocumentCancelEvent(Me, canceleventargs)

        If canceleventargs.Cancel Then Exit Sub

        ' A FileName of Nothing compares equal to "" in Visual Basic, so nothing is written, yet
        ' AfterSave is still raised.
        If Me._fileName <> "" Then
            Me._document.Save(Me._fileName)
        End If

        Me.OnDocumentEvent(Me, New DocumentEventArgs(DocumentAction.AfterSave, Me))
    End Sub

    Public Sub Save(fileName As String) Implements IDocument.Save
        Dim canceleventargs As New DocumentCancelEventArgs(DocumentAction.BeforeSave, Me)
        Me.OnDocumentCancelEvent(Me, canceleventargs)

        If canceleventargs.Cancel Then Exit Sub

        ' Writes to the given path without changing FileName, so a later parameterless Save goes
        ' to the old file.
        Me._document.Save(fileName)
        Me.OnDocumentEvent(Me, New DocumentEventArgs(DocumentAction.AfterSave, Me))
    End Sub

    Public Sub Save(outStream As System.IO.Stream) Implements IDocument.Save
        Dim canceleventargs As New DocumentCancelEventArgs(DocumentAction.BeforeSave, Me)
        Me.OnDocumentCancelEvent(Me, canceleventargs)

        If canceleventargs.Cancel Then Exit Sub

        Me._document.Save(outStream)
        ' The stream is flushed but neither closed nor rewound; the caller keeps ownership of it.
        outStream.Flush()

        Me.OnDocumentEvent(Me, New DocumentEventArgs(DocumentAction.AfterSave, Me))
    End Sub
    ''' <summary>
    ''' The serializer attribute affects only XmlSerializer; the value itself lives on the root
    ''' element, and an absent attribute reads as String.Empty, the same as an empty one.
    ''' </summary>
    <XmlAttribute("Product")>
    Public Property Product As String Implements IDocument.Product
        Get
            If Me._document.DocumentElement.HasAttribute("Product") Then
                Return Me._document.DocumentElement.Attributes.GetNamedItem("Product").Value
            Else
                Return String.Empty
            End If
        End Get
        Set(value As String)
            If Me._document.DocumentElement.HasAttribute("Product") Then
                Me._document.DocumentElement.Attributes.GetNamedItem("Product").Value = value
            Else
                ' A missing attribute is created and appended after the root's existing ones.
                Dim attrib As XmlAttribute = Me._document.CreateAttribute("Product")
                attrib.Value = value
                Me._document.DocumentElement.Attributes.Append(attrib)
            End If
        End Set
    End Property

    <XmlAttribute("Version")>
    Public Property Version As String Implements IDocument.Version
        Get
            ' The root attribute is named Ver, though the property and its serializer name say
            ' Version.
            If Me._document.DocumentElement.HasAttribute("Ver") Then
                Return Me._document.DocumentElement.Attributes.GetNamedItem("Ver").Value
            Else
                Return String.Empty
            End If
        End Get
        Set(value As String)
            If Me._document.DocumentElement.HasAttribute("Ver") Then
                Me._document.DocumentElement.Attributes.GetNamedItem("Ver").Value = value
            Else
                Dim attrib As XmlAttribute = Me._document.CreateAttribute("Ver")
                attrib.Value = value
                Me._document.DocumentElement.Attributes.Append(attrib)
            End If
        End Set
    End Property

    Public Overridable Sub OnDocumentEvent(Sender As Object, e As DocumentEventArgs)
        ' Sender is passed through unchanged; overriding this intercepts every DocumentEvent the
        ' class raises, including the one from the parameterless constructor.
        RaiseEvent DocumentEvent(Sender, e)
    End Sub
    Public Overridable Sub OnDocumentCancelEvent(Sender As Object, e As DocumentCancelEventArgs)
        RaiseEvent DocumentCancelEvent(Sender, e)
    End Sub
    ''' <summary>
    ''' Edition, Template and Family follow the same read and create-on-write pattern as Product.
    ''' </summary>
    <XmlAttribute("Edition")>
    Public Property Edition As String Implements IDocument.Edition
        Get
            If Me._document.DocumentElement.HasAttribute("Edition") Then
                Return Me._document.DocumentElement.Attributes.GetNamedItem("Edition").Value
            Else
                Return String.Empty
            End If
        End Get
        Set(value As String)
            If Me._document.DocumentElement.HasAttribute("Edition") Then
                Me._document.DocumentElement.Attributes.GetNamedItem("Edition").Value = value
            Else
                Dim attrib As XmlAttribute = Me._document.CreateAttribute("Edition")
                attrib.Value = value
                Me._document.DocumentElement.Attributes.Append(attrib)
            End If
        End Set
    End Property
    <XmlAttribute("Template")>
    Public Property Template As String Implements IDocument.Template
        Get
            If Me._document.DocumentElement.HasAttribute("Template") Then
                Return Me._document.DocumentElement.Attributes.GetNamedItem("Template").Value
            Else
                Return String.Empty
            End If
        End Get
        Set(value As String)
            If Me._document.DocumentElement.HasAttribute("Template") Then
                Me._document.DocumentElement.Attributes.GetNamedItem("Template").Value = value
            Else
                Dim attrib As XmlAttribute = Me._document.CreateAttribute("Template")
                attrib.Value = value
                Me._document.DocumentElement.Attributes.Append(attrib)
            End If
        End Set
    End Property
    <XmlAttribute("Family")>
    Public Property Family As String Implements IDocument.Family
        Get
            If Me._document.DocumentElement.HasAttribute("Family") Then
                Return Me._document.DocumentElement.Attributes.GetNamedItem("Family").Value
            Else
                Return String.Empty
            End If
        End Get
        Set(value As String)
            If Me._document.DocumentElement.HasAttribute("Family") Then
                Me._document.DocumentElement.Attributes.GetNamedItem("Family").Value = value
            Else
                Dim attrib As XmlAttribute = Me._document.CreateAttribute("Family")
                attrib.Value = value
                Me._document.DocumentElement.Attributes.Append(attrib)
            End If
        End Set
    End Property
End Class
