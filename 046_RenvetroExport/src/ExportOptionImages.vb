' Exports chart and tree-chart items of a plan document as image files in a chosen folder, driven
' by a three-step wizard. GetWizard builds the steps in this order: pick items, pick a folder,
' then choose finish options. When the finish step raises Advancing, the handler reads all three
' steps and calls CreateImageFiles. CreateImageFiles walks the outline depth-first, renders each
' supported item and writes it to disk, asking before it overwrites an existing file. Document and
' Outline must be set before WizardSteps is first read, because the wizard is built from them and
' is discarded whenever either one changes.
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports Renvetro.Data
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Document
Imports Renvetro.Document.Fenbetix

Public Class ExportOptionImages
    Implements IExportOption



#Region " Fields and Properties "

    Private WithEvents SelectFolder As SelectFolder
    Private WithEvents FinishExport As FinishExport

    ''' <summary>
    ''' Item-picking step. Its AllItems flag and SelectedItems list decide which outline nodes are
    ''' exported.
    ''' </summary>
    Private WithEvents DocSelection As ItemOfTypeSelection
    Private _Key As String = "Images"
    Private _Description As String = "Create images for each chart in your document."
    Private _Name As String = "Chart Images"
    Private _WizardSteps As Wizard.SimpleWizardSteps
    Private _Document As IPlanDocument
    Private _Outline As IOutlineNodeCollection

    Public Property Key() As String Implements export.IExportOption.Key
        Get
            Return _Key
        End Get
        Set(ByVal value As String)
            _Key = value
        End Set
    End Property

    Public Property Description() As String Implements export.IExportOption.Description
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Public Property Name() As String Implements export.IExportOption.Name
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    ''' <summary>
    ''' Format used for every rendered image. Its ToString also supplies the file extension, so the
    ''' default Png gives names such as Sales.Png.
    ''' </summary>
    Public ImageFormat As Drawing.Imaging.ImageFormat = ImageFormat.Png

    Public Property WizardSteps() As Wizard.IWizardSteps Implements export.IExportOption.WizardSteps
        Get
            ' Built lazily on first read and cached, so repeated reads return the same steps until
            ' Document or Outline clears the cache.
            If _WizardSteps Is Nothing Then
                _WizardSteps = GetWizard()
            End If
            Return _WizardSteps
        End Get
        Set(ByVal value As Wizard.IWizardSteps)
            ' The steps are always derived from the document and outline, so assigning them
            ' directly is rejected.
            Throw New ApplicationException()
        End Set
    End Property

#End Region

#Region " Get the Wizard "
    Private Function GetWizard() As Wizard.SimpleWizardSteps
        Dim Wizard As New Renvetro.Wizard.SimpleWizardSteps
        DocSelection = New ItemOfTypeSelection
        ' Passes the current document and outline along with two type names, so both fields must
        ' be set before the wizard is built.
        DocSelection.Init(_Document, _Outline, "Charts", "OrganizationalCharts")
        Wizard.Add(DocSelection)


        SelectFolder = New SelectFolder
        Wizard.Add(SelectFolder)

        FinishExport = New FinishExport
        FinishExport.ViewText = "View folder upon completion"
        Wizard.Add(FinishExport)
        Return Wizard
    End Function

#End Region

    Public Overrides Function ToString() As String
        Return _Name
    End Function

    Public Property Document() As Renvetro.Document.IDocument Implements export.IExportOption.Document
        Get
            Return _Document
        End Get
        Set(ByVal value As Renvetro.Document.IDocument)
            ' CType throws InvalidCastException when the document is not an IPlanDocument.
            ' Clearing the cached steps forces the wizard to be rebuilt against the new document.
            _Document = CType(value, IPlanDocument)
            _WizardSteps = Nothing
        End Set
    End Property

    Private Sub FinishExport_Advancing(ByVal sender As Object, ByVal CancelEventArgs As System.ComponentModel.CancelEventArgs) Handles FinishExport.Advancing
        ' IIf evaluates both branches, then yields Nothing when all items are chosen.
        ' CreateImageFiles treats Nothing as the whole outline.
        CreateImageFiles(SelectFolder.SelectedFolder, FinishExport.ViewAfterExport, CType(IIf(DocSelection.AllItems, Nothing, DocSelection.SelectedItems), IOutlineNodeCollection))
    End Sub

    ''' <summary>
    ''' Continue is passed ByRef through the recursion, so a YesToAll or NoToAll answer given for
    ''' one file carries over to every later file, at any depth.
    ''' </summary>
    Private Sub CreateImageFiles(ByVal Folder As String, ByVal View As Boolean, ByVal SelectedItems As IOutlineNodeCollection, Optional ByRef [Continue] As YesNoAll.Results = YesNoAll.Results.Yes)
        If SelectedItems Is Nothing Then SelectedItems = _Outline
        For Each Node As IOutlineNode In SelectedItems
            Dim DataItem As IDataItem = Node.GetDataItem
            ' Nodes without a PlanItem produce no image, but their children are still visited
            ' further down.
            If TypeOf DataItem Is PlanItem Then

                Dim PlanItem As PlanItem = DataItem
                Dim Filename As String = Nothing

                Dim ImageData As BlobItem
                If TypeOf PlanItem Is ChartItem Then
                    Dim PublishChart As Charts.IPublishChart = New Charts.CFX.Windows.Forms.ChartEditor
                    PublishChart.ImageFormat = Me.ImageFormat
                    ' The chart definition is looked up by the item's ID, and its data source
                    ' range is resolved from the current workbook before rendering.
                    Dim chart As Charts.Definitions.ChartDefinition = _Document.ChartDefinitions(PlanItem.ID)
                    Dim ChartRange As Tables.RangeItem = _Document.SpreadsheetModel.CurrentWorkbook.GetRangeItem(chart.DataSourceRange, False)
                    PublishChart.CurrencySymbol = _Document.SpreadsheetModel.CurrentWorkbook.CurrencySymbol
                    CType(PublishChart, Charts.IDisplayChart).Display(chart, ChartRange, Node.CleanTitle)
                    ImageData = PublishChart.Create
                    ' For example, a node titled Revenue exported as PNG into folder Out becomes
                    ' Out\Revenue.Png.
                    Filename = IO.Path.Combine(Folder, Node.CleanTitle & "." & PublishChart.ImageFormat.ToString)
                ElseIf TypeOf PlanItem Is TreeChartItem Then
                    Dim TreeChart As TreeChartItem = PlanItem
                    Dim PublishChart As TreeCharts.IPublishTreeChart = New TreeCharts.Windows.Forms.DisplayTreeChart
                    PublishChart.ImageFormat = Me.ImageFormat
                    PublishChart.Model = TreeChart.Model
                    ImageData = PublishChart.Create
                    Filename = IO.Path.Combine(Folder, Node.CleanTitle & "." & PublishChart.ImageFormat.ToString)
                Else
                    ' Other plan item kinds produce no file, and Filename stays Nothing.
                    ImageData = Nothing
                End If

                If ImageData IsNot Nothing Then
                    If My.Computer.FileSystem.FileExists(Filename) Then
                        ' Once YesToAll has been chosen, existing files are overwritten without
                        ' asking again.
                        If [Continue] <> YesNoAll.Results.YesToAll Then
                            Dim ConfirmOverwrite As New YesNoAll
                            [Continue] = ConfirmOverwrite.ShowDialog(IO.Path.GetFileName(Filename) & " already exists." & vbCrLf & "Do you want to replace it?", _
                                                                     "Confirm Overwrite", _
                                                                     System.Drawing.SystemIcons.Warning.ToBitmap)
                        End If
                    End If

                    ' New files also reach this point; with Continue at Yes or YesToAll they are
                    ' written straight away.
                    Select Case [Continue]
                        Case YesNoAll.Results.NoToAll
                            ' Stops this level. The caller sees NoToAll through the ByRef argument
                            ' and stops as well.
                            Exit For
                        Case YesNoAll.Results.Yes, YesNoAll.Results.YesToAll
                            'Continue on the overwrite
                            ImageData.WriteFile(Filename)
                        Case YesNoAll.Results.No
                            'do not overwrite, and reset the "Continue" value
                            [Continue] = YesNoAll.Results.Yes
                        Case Else
                            'Ignore everything else and move to the next image
                    End Select
                End If
            End If
            If Node.Nodes.Count > 0 Then
                ' View is passed as False so the folder is opened only once, by the top-level
                ' call.
                Call CreateImageFiles(Folder, False, Node.Nodes, [Continue])
                If [Continue] = YesNoAll.Results.NoToAll Then Exit For
            End If
        Next
        ' Runs after the loop even when NoToAll ended it, and opens the folder through the shell.
        If View Then Process.Start(Folder)
    End Sub

    Public Property Outline() As IOutlineNodeCollection Implements export.IExportOption.Outline
        Get
            Return _Outline
        End Get
        Set(ByVal value As IOutlineNodeCollection)
            _Outline = value
            ' Clearing the cache makes the next WizardSteps read rebuild the selection step from
            ' the new outline.
            _WizardSteps = Nothing
        End Set
    End Property

End Class
