Imports System.Collections.ObjectModel
Imports System.Xml
Imports System.IO
Imports Renvetro.Fact
Imports Renvetro.Expert

''' <summary>
''' A content model whose only document type is FenbetixXMLDocument.
''' </summary>
Public Class FenbeTixModel
    Inherits Renvetro.Data.ContentModel

    Public Sub New() 'ctor
        MyBase.New()
        ' The defaults are cleared before the add, so Documents.Open yields only
        ' FenbetixXMLDocument.
        MyBase.Documents.DocTypes.Clear() 'clean up default types 
        MyBase.Documents.DocTypes.Add(GetType(FenbetixXMLDocument))
    End Sub

    ''' <summary>
    ''' given the string file name, open the file, look at the content, find the plan
    ''' to determine the kind of document it is.
    ''' </summary>
    ''' <param name="fileName">the xml files to get initial plan data from</param>
    Public Overrides Function OpenDocument(ByVal fileName As String) As IDocument
        ' Opening by name hydrates fully by default.
        Return Me.OpenDocument(fileName, True)
    End Function
    Public Overrides Function OpenDocument(ByVal fileName As String, ByVal fullHydration As Boolean) As IDocument
        Dim newIDocument As IDocument = MyBase.Documents.Open(fileName)
        OpenDocumentSub(newIDocument, fullHydration)
        Return newIDocument
    End Function

    Public Overrides Function OpenDocument(ByVal st As Stream) As IDocument
        Return Me.OpenDocument(st, True)
    End Function

    Public Overrides Function OpenDocument(ByVal st As Stream, ByVal fullHydration As Boolean) As IDocument
        Dim newIDocument As IDocument = MyBase.Documents.Open(st) 'stream would have to be one XML document
        OpenDocumentSub(newIDocument, fullHydration)
        Return newIDocument
    End Function

    ''' <summary>
    ''' Opens the same way as OpenDocument but without full hydration, and returns the document as
    ''' IDocumentInfo.
    ''' </summary>
    Public Overrides Function OpenDocumentInfo(ByVal fileName As String) As Renvetro.Data.IDocumentInfo
        Dim newIDocument As IDocument = MyBase.Documents.Open(fileName)
        OpenDocumentSub(newIDocument, False)
        Return newIDocument
    End Function
    Public Overrides Function OpenDocumentInfo(ByVal st As System.IO.Stream) As Renvetro.Data.IDocumentInfo
        Dim newIDocument As IDocument = MyBase.Documents.Open(st) 'stream would have to be one XML document
        OpenDocumentSub(newIDocument, False)
        Return newIDocument
    End Function
    ''' <summary>
    ''' Only XMLDataDocument instances get a data model. Any other document is returned as opened.
    ''' </summary>
    Private Sub OpenDocumentSub(ByRef newDocument As IDocument, ByVal fullHydration As Boolean)
        Try
            If TypeOf newDocument Is XMLDataDocument Then
                Dim dmf As New FenbeTixFactoryXML(Me)
                ' The document's content must be an XmlDocument; otherwise the cast throws.
                dmf.InitDefaultDataModel(CType(CType(newDocument, Renvetro.Data.IDocumentInfo).Document, XmlDocument), fullHydration)
            End If
        Catch e As Exception
            Throw e
        End Try

    End Sub

    Public Sub Save()    ' save the collection of open XML documents
        Me.Documents.Save()
    End Sub
    ''' <summary>
    ''' Acts only when exactly one document is open. With none or several, nothing is saved and no
    ''' error is raised. The new FileName stays on the document, so a later Save() writes there too.
    ''' </summary>
    Public Sub Save(ByVal fileName As String)
        If Me.Documents.Count = 1 Then
            CType(Me.Documents.Item(0), IDocumentInfo).FileName = fileName  'dirty hack to fix problem on very important day.
            Me.Save()
        End If
    End Sub

    Public Overrides Sub NotifyDocumentEvent(ByVal Sender As Object, ByVal e As Renvetro.Data.DocumentEventArgs)

    End Sub

    ''' <summary>
    ''' When an XMLDataDocument is saved and its XML holds a RelationshipGroups element, every
    ''' relationship group in Data is saved first. Cancel is never set here, so the save always goes
    ''' ahead, and errors in this step are ignored.
    ''' </summary>
    Public Overrides Sub NotifyDocumentCancelEvent(ByVal sender As Object, ByVal e As Renvetro.Data.DocumentCancelEventArgs)

        If (TypeOf e.Document Is XMLDataDocument) AndAlso e.Action = DocumentAction.BeforeSave Then
            Try
                Dim doc As XMLDataDocument = CType(e.Document, XMLDataDocument)
                'hack alert - the event addRelationshipGroup is not detected because of a bug in the code.
                'at startup addRelationshipGroup is only called once, before the DocumentModelHydrate is done.
                'so I am going to detect whether there is a relationshipGroups element at save.
                '  if there is one, then I will save it.
                Dim rootNode As Xml.XmlDocument = CType(doc.Document, Xml.XmlDocument)
                ' The name is case-sensitive and matches what ConvertFenbetix produces from
                ' relationshipGroups.
                Dim testNode As Xml.XmlNode = rootNode.SelectSingleNode("//RelationshipGroups")
                If testNode IsNot Nothing Then
                    'I know this is ugly but it is a workaround until I have time to correct the bug in opening a plan
                    'one of these days I will recreate the proper sequence of method calls so the xml document will be loaded
                    'in a standard hydrated form.
                    For Each nodes As IRelationNodeCollection In Me.Data.RelationshipGroups
                        nodes.Save()
                    Next
                End If
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Only Documents.Item(0) is used, and nothing happens unless it is an XMLDataDocument.
    ''' </summary>
    Public Overrides Sub InitializeExpertModel()
        ' to take a snapshot of all the xml data for the plan
        If Not Me.Documents Is Nothing AndAlso Me.Documents.Count > 0 Then  'I hope this is the one current document

            Dim firstDocument As IDocument = Me.Documents.Item(0)
            If TypeOf firstDocument Is XMLDataDocument Then
                Dim factFactory As New FenbeTixFactoryXML(Me)
                factFactory.InitializeExpertModel()
            End If

        End If

    End Sub                 ' creates the factory to look through all open documents and pull out FactCollections

    ''' <summary>
    ''' As with InitializeExpertModel, only the first document is used, and only if it is an
    ''' XMLDataDocument.
    ''' </summary>
    Public Overrides Sub InitializeOutlines()
        ' create the initial outline data to answer inquiries for the expert system
        If Not Me.Documents Is Nothing AndAlso Me.Documents.Count > 0 Then  'I hope this is the one current document

            Dim firstDocument As IDocument = Me.Documents.Item(0)
            If TypeOf firstDocument Is XMLDataDocument Then
                Dim factFactory As New FenbeTixFactoryXML(Me)
                factFactory.InitializeOutlines()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Temporary until we overhaul the Items listing in pdm to be a factCollection type
    ''' as well (with a node to object converter
    ''' </summary>
    Public Overrides Sub NotifyAfterMerge(ByVal sender As Object, ByVal e As AfterMergeEventArgs)

        Try

            ' Without an expert model there is nothing to update.
            If Me.ExpertModel Is Nothing Then
                Exit Try
            End If

            ' A group with the same ID is dropped and its fact cache cleared, so the merged items
            ' replace it rather than sitting beside it.
            If Me.ExpertModel.FactGroups.Contains(e.Items.ID) Then
                Me.ExpertModel.FactGroups.FactCache = Nothing
                Me.ExpertModel.FactGroups.Remove(e.Items.ID)
            End If
            Me.ExpertModel.FactGroups.Add(e.Items)

        Catch ex As Exception
        End Try
    End Sub


End Class
