' A Windows Forms dialog that publishes outline content by printing it or showing a preview, using
' either the whole outline or a subset taken from checked nodes in an embedded outline control.
' Init must run before the dialog is shown, because it supplies the content model, the nodes, the
' document visitor and the data-type images. The Print and Preview buttons set the action and an
' OK result, hide the form, publish, then close. Printer settings chosen through a print dialog
' are kept in one field and passed to whichever provider runs.
Imports Renvetro.Outline
Imports Renvetro.Data
Imports Renvetro.Publish
Imports System.Drawing.Printing
Imports Renvetro.Document
Imports Renvetro.Data.Sections
Imports Renvetro.Data.Sections.Windows.Forms
Namespace Windows.Forms
Public Class PrintSelectedItemsDialog

    Public Enum PublishActionEnum
        [Print]
        [Preview]
    End Enum

    ''' <summary>
    ''' Defaults to Preview, so after Cancel the property still reads Preview unless an action
    ''' button set it earlier.
    ''' </summary>
    Private _publishAction As PublishActionEnum = PublishActionEnum.Preview
    Private _contentModel As ContentModel
    Private _outlineNodes As IOutlineNodeCollection
    Private _publishDocumentVisitor As PublishDocumentVisitor
    ''' <summary>
    ''' Created with the dialog and replaced only when the print dialog returns OK; both
    ''' PerformPrint and PerformPreview pass this instance to their provider.
    ''' </summary>
    Private _printerSettings As New PrinterSettings
    Private _dataTypes As DataTypes


    Public Sub Init(ByVal dataTypes As DataTypes, ByVal contentModel As ContentModel, ByVal outlineNodes As IOutlineNodeCollection, ByVal publishDocumentVisitor As PublishDocumentVisitor)
        Me._contentModel = contentModel
        Me._outlineNodes = outlineNodes
        Me._publishDocumentVisitor = publishDocumentVisitor
        ' A Nothing argument leaves the current images in place, since the DataTypes setter
        ' iterates the collection.
        If dataTypes IsNot Nothing Then
            Me.DataTypes = dataTypes
        End If
        ' The outline control gets the same nodes that are published when it is disabled.
        SimpleOutline1.Init(contentModel, outlineNodes)
    End Sub

    Public Property PublishAction() As PublishActionEnum
        Get
            Return _publishAction
        End Get
        Set(ByVal value As PublishActionEnum)
            _publishAction = value
        End Set
    End Property

    Private Sub Print_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Print_Button.Click
        PublishAction = PublishActionEnum.Print
        Me.DialogResult = DialogResult.OK
        ' Hiding first keeps the form off screen while the provider runs, and DialogResult is
        ' already OK for a caller waiting on ShowDialog.
        Me.Hide()
        PerformPrint()
        Me.Close()
    End Sub

    Private Sub Preview_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Preview_Button.Click
        PublishAction = PublishActionEnum.Preview
        Me.DialogResult = DialogResult.OK
        Me.Hide()
        PerformPreview()
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Both radio handlers only toggle SimpleOutline1.Enabled, which is the flag
    ''' CreatePublishDocument reads to choose what to publish.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        SimpleOutline1.Enabled = Not RadioButton1.Checked
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        SimpleOutline1.Enabled = RadioButton2.Checked
    End Sub

    Public Sub PerformPrint()
        Dim printProviderFactory As New PublishProviderFactory
        Dim prov As IPublishProvider = printProviderFactory.CreatePrintProvider
        Dim doc As PublishDocument = CreatePublishDocument()
        Dim args() As Object = New Object() {doc}
        ' Turns off the provider's own dialog so the settings from PrinterSettings_Button apply
        ' directly.
        prov.UseDialog = False
        ' The cast requires the factory to return this concrete type; any other type throws
        ' InvalidCastException.
        CType(prov, Renvetro.Publish.Component1.C1PrintProvider).PrinterSettings = _printerSettings
        prov.Go(args)
    End Sub

    Public Sub PerformPreview()
        Dim printProviderFactory As New PublishProviderFactory
        Dim prov As IPublishProvider = printProviderFactory.CreatePreviewProvider
        Dim doc As PublishDocument = CreatePublishDocument()
        Dim args() As Object = New Object() {doc}
        CType(prov, Renvetro.Publish.Component1.C1PreviewProvider).PrinterSettings = _printerSettings
        prov.Go(args)
    End Sub

    Private Sub PrinterSettings_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrinterSettings_Button.Click
        Dim dlg As New PrintDialog
        dlg.PrinterSettings = _printerSettings
        ' Enables page-range choice; the chosen range travels inside the returned PrinterSettings.
        dlg.AllowSomePages = True
        If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            _printerSettings = dlg.PrinterSettings
        End If
    End Sub

    Private Sub SectionOptions_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SectionOptions_Button.Click
        Dim ta As New Renvetro.Data.Sections.Windows.Forms.SectionsCommand(Me._contentModel)
        ta.Execute()
    End Sub

    Private Function CreatePublishDocument() As PublishDocument

        Dim outlineNodes As IOutlineNodeCollection
        ' Example: with RadioButton2 checked the control is enabled and a new collection built
        ' from its checked nodes is published; otherwise the full collection given to Init is
        ' used.
        If Me.SimpleOutline1.Enabled Then
            outlineNodes = SimpleOutline1.OutlineNodes.CreateOutlineFromCheckedNodes(True)
        Else
            outlineNodes = Me._outlineNodes
        End If
        ' The visitor passed to Init fills its Document while walking the nodes, and the same
        ' instance serves every call.
        outlineNodes.Accept(_publishDocumentVisitor)
        Return _publishDocumentVisitor.Document
    End Function

    Public Property DataTypes() As Renvetro.Document.DataTypes
        Get
            Return _dataTypes
        End Get
        Set(ByVal value As Renvetro.Document.DataTypes)
            _dataTypes = value
            ' Clearing first prevents duplicate Id keys when the property is set again.
            ImageList1.Images.Clear()
            Dim dataTypeItem As DataType
            For Each dataTypeItem In _dataTypes
                ImageList1.Images.Add(dataTypeItem.Id, dataTypeItem.SmallImage)
            Next
            SimpleOutline1.ImageList = ImageList1

        End Set
    End Property

    Private Sub PrintSelectedItemsDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Applied on Load so the dialog uses the system icon-title font instead of the designer
        ' font.
        Me.Font = SystemFonts.IconTitleFont
    End Sub
End Class
End Namespace
