Imports System.IO
Imports System.Xml

''' <summary>
''' The plan's XML document. A plan written in the old lower-case schema (root element
''' "fenbetix") is converted by ConvertFenbetix as soon as it is opened, so the model only ever
''' reads the current schema.
''' </summary>
Public Class FenbetixXMLDocument
    Inherits XMLDataDocument

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal fileName As String)
        MyBase.New(fileName)
    End Sub

    Public Sub New(ByVal st As Stream)
        MyBase.New(st)
    End Sub

    ''' <summary>
    ''' AfterOpen reaches this override before any handler, so the conversion is done before the
    ''' document is read.
    ''' </summary>
    Public Overrides Sub OnDocumentEvent(ByVal Sender As Object, ByVal e As DocumentEventArgs)
        If e.Action = DocumentAction.AfterOpen Then
            ConvertLegacySchema()
        End If
        MyBase.OnDocumentEvent(Sender, e)
    End Sub

    ''' <summary>
    ''' A converter failure leaves the document as it was loaded.
    ''' </summary>
    Private Sub ConvertLegacySchema()
        Dim xmlDocument As XmlDocument = TryCast(Me.Document, XmlDocument)
        If xmlDocument Is Nothing OrElse xmlDocument.DocumentElement Is Nothing Then
            Return
        End If
        If xmlDocument.DocumentElement.LocalName <> "fenbetix" Then
            Return
        End If

        Dim source As Stream = New MemoryStream
        xmlDocument.Save(source)
        source.Position = 0
        Dim converted As Stream = New ConvertFenbetix().Go(source)
        If converted Is Nothing Then
            Return
        End If

        Dim convertedDocument As New XmlDocument
        convertedDocument.XmlResolver = Nothing
        convertedDocument.Load(converted)
        Me.Document = convertedDocument
    End Sub

End Class
