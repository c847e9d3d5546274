' Implements IPrinter by sending preview, print and document requests through Helper. Preview, and
' print without selection, build a publish document and hand it to a provider from
' PublishProviderFactory. Print with selection instead prepares a fully checked, numbered copy of
' the outline and a matching visitor, and passes both to a modal PrintSelectedItemsDialog.
Imports Renvetro.Document.Fenbetix
Imports Renvetro.Data
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Charts
Imports Renvetro.Charts.Definitions
Imports Renvetro.Charts.CFX.Windows.Forms
Imports Renvetro.Core.Print
Imports Renvetro.Core.Publish
Imports Renvetro.Core.Publish.Windows.Forms
Imports Renvetro.Publish
Imports Renvetro.Tables
Imports Renvetro.Tables.Definitions
Imports Renvetro.Tables.SSGear
Imports Renvetro.TreeCharts
Imports Renvetro.TreeCharts.Windows.Forms

Public Class Printer
    Implements IPrinter

    Public Sub Preview(ByVal Document As Renvetro.Document.IDocument, ByVal Parent As Object, Optional ByVal Outline As IOutlineNodeCollection = Nothing) Implements Renvetro.Core.Print.IPrinter.Preview

        If Outline Is Nothing Then Outline = Document.CurrentOutline

        Dim PublishDocument = Helper.GetPublishDocument(Document, Outline)

        Dim PublishProviderFactory As New PublishProviderFactory
        Dim PreviewProvider As IPublishProvider
        PreviewProvider = PublishProviderFactory.CreatePreviewProvider()
        ' Go takes its arguments as an Object array; here the single element is the publish
        ' document.
        PreviewProvider.Go(New Object() {PublishDocument})
    End Sub

    Public Sub Print(ByVal Document As Renvetro.Document.IDocument, ByVal Parent As Object, Optional ByVal Outline As IOutlineNodeCollection = Nothing, Optional ByVal AllowSelection As Boolean = True) Implements Renvetro.Core.Print.IPrinter.Print

        If Outline Is Nothing Then Outline = Document.CurrentOutline

        If AllowSelection Then

            ' CheckAll runs on the caller's outline before copying, so the copy holds every node.
            ' The copy is checked again so the dialog starts with every item selected.
            Outline.CheckAll()

            Outline = Outline.CreateOutlineFromCheckedNodes()
            Outline.CheckAll()
            Outline.ApplyOutlineNumbers()

            Dim Visitor = Helper.GetPublishDocumentVisitor(Document, Outline)

            ' Using disposes the dialog once ShowDialog returns.
            Using PrintSelectedItemsDialog As New Renvetro.Core.Publish.Windows.Forms.PrintSelectedItemsDialog()

            PrintSelectedItemsDialog.Init(Document.DataItemInfo.DataTypes, Document.ContentModel, Outline, Visitor)

            ' Parent arrives as Object and becomes the dialog owner only when it implements
            ' IWin32Window; otherwise Nothing is passed to ShowDialog.
            Dim ParentWindow As System.Windows.Forms.IWin32Window = Nothing
            If TypeOf Parent Is System.Windows.Forms.IWin32Window Then
                ParentWindow = DirectCast(Parent, System.Windows.Forms.IWin32Window)
            End If

            PrintSelectedItemsDialog.ShowDialog(ParentWindow)
            End Using
        Else

            ' Helper makes its own checked copy when the outline is not an
            ' OutlineNodeCollection(Of OutlineNode), and the result goes to the print provider.
            Dim PublishDocument = Helper.GetPublishDocument(Document, Outline)

            Dim PublishProviderFactory As New PublishProviderFactory
            Dim PrintProvider As IPublishProvider
            PrintProvider = PublishProviderFactory.CreatePrintProvider()
            PrintProvider.Go(New Object() {PublishDocument})
        End If

    End Sub

    ''' <summary>
    ''' A Nothing outline is resolved inside Helper to the document's current outline.
    ''' </summary>
    Public Function GetPublishDocument(ByVal Document As Renvetro.Document.IDocument, Optional ByVal Outline As IOutlineNodeCollection = Nothing) As PublishDocument Implements IPrinter.GetPublishDocument
        Return Helper.GetPublishDocument(Document, Outline)
    End Function

End Class
