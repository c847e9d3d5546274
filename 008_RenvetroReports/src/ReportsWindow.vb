' A dialog lists reports and shows a preview of the one that is selected. Choosing a list item
' looks up its IReport in the Reports dictionary and makes it current. That refreshes the title,
' description, buttons and preview outline. Export, Print and Preview each pass the current
' report's outline to Exporter or Printer. The caller must set the public fields before the form
' loads, because Load and the handlers use them directly.
Imports Renvetro.Document
Imports Renvetro.Data
Imports Renvetro.Core.HelpSystem
Imports Renvetro.Outline
Imports Renvetro.Core.Print
Imports Renvetro.Core.Export

Public Class ReportsWindow

    Public ReportGroups As ReportGroups
    Public Exporter As IExporter
    Public Printer As IPrinter
    ''' <summary>
    ''' The selection handler reads this dictionary through its indexer, so every list item needs an
    ''' entry here.
    ''' </summary>
    Public Reports As Dictionary(Of ListViewItem, IReport)
    Public Document As Document.IDocument

    ' Subject to change for multi-select support
    Public Property CurrentReport() As IReport
        Get
            Return _CurrentReport
        End Get
        Set(ByVal value As IReport)
            _CurrentReport = value
            ' A null report turns the buttons off, which keeps the click handlers from running
            ' while no report is current.
            If _CurrentReport IsNot Nothing Then
                LabelTitle.Text = CurrentReport.Name
                ButtonExport.Enabled = True
                ButtonPreview.Enabled = True
                ButtonPrint.Enabled = True
                LabelDescription.Text = _CurrentReport.Description
                ' The handlers below call GetOutline again, so export and print do not reuse the
                ' outline built for the preview.
                SimpleOutline.Init(Document.ContentModel, _CurrentReport.GetOutline(Document))
            Else
                LabelTitle.Text = String.Empty
                ButtonExport.Enabled = False
                ButtonPreview.Enabled = False
                ButtonPrint.Enabled = False
                LabelDescription.Text = String.Empty
            End If
        End Set
    End Property
    Private _CurrentReport As IReport

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        ' Cancel is returned because closing the window does not choose anything.
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub ListView1_ClientSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.ClientSizeChanged
        ' The single column is stretched to the full client width, so no horizontal gap is left.
        ListView1.Columns.Item(0).Width = ListView1.ClientSize.Width
    End Sub

    Private Sub ReportsWindow_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged
        ' The title is drawn six points larger than the form font. For example, a 9-point form
        ' font gives a 15-point title.
        LabelTitle.Font = GetFont(Font, 6)
    End Sub
    Private Shared Function GetFont(ByVal Font As Font, ByVal SizeOffset As Integer, Optional ByVal Style As FontStyle = FontStyle.Regular) As Font
        Try
            Return New Font(Font.FontFamily, Font.Size + SizeOffset, Style)
        Catch ex As ArgumentException
            Return New Font(Font.FontFamily, Font.Size + SizeOffset, Font.Style)
        End Try
    End Function

    Private Sub Reporter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Setting Font raises FontChanged, which sizes the title label to match.
        Font = SystemFonts.IconTitleFont
        ' Needs at least one list item. Selecting it raises ItemSelectionChanged, which makes the
        ' first report current, unless Go already selected the report asked for.
        If ListView1.SelectedItems.Count = 0 Then ListView1.Items(0).Selected = True
    End Sub

    Private Sub ListView1_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ListView1.ItemSelectionChanged
        ' The event also fires when an item is deselected. A deselection leaves the current report
        ' as it was.
        If e.IsSelected Then
            CurrentReport = Reports(e.Item)
        End If
    End Sub

    Private Sub ButtonExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExport.Click
        Exporter.Export(Document, Me, _CurrentReport.GetOutline(Document))
    End Sub

    Private Sub ButtonPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPrint.Click
        Printer.Print(Document, Me, _CurrentReport.GetOutline(Document), True)
    End Sub

    Private Sub ButtonPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPreview.Click
        Printer.Preview(Document, Me, _CurrentReport.GetOutline(Document))
    End Sub

End Class
