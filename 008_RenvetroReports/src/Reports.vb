' Opens a modal window that lists the enabled reports, grouped by report group, for one document.
' Go builds a fresh ReportsWindow for each call and fills it with the exporter, printer and
' document. It loads one icon per data type, lists the reports, shows the dialog and disposes it.
' ReportGroups, Exporter, Printer and HelpSystem must be assigned before Go is called. Help
' requests raised by the window go through ShowHelp to the "Reports" topic.
Imports System.Windows.Forms
Imports Renvetro.Document
Public Class Reporter
    Implements Renvetro.Core.Reports.IReporter

    Public ReportGroups As ReportGroups
    Public Exporter As Renvetro.Core.Export.IExporter
    Public Printer As Renvetro.Core.Print.IPrinter
    Public HelpSystem As Renvetro.Core.HelpSystem.IHelpSystem

    ''' <summary>
    ''' WithEvents is needed for the Handles clauses below; the field is only set while Go is
    ''' running.
    ''' </summary>
    Private WithEvents ReportsWindow As ReportsWindow

    Private Sub ReportsWindow_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ReportsWindow.HelpButtonClicked
        ShowHelp()
    End Sub

    Private Sub ReportsWindow_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles ReportsWindow.HelpRequested
        ShowHelp()
    End Sub

    Private Sub ShowHelp()
        HelpSystem.ShowTopic("Reports", Me)
    End Sub

    Public Sub Go(ByVal Document As IDocument, ByVal Parent As Object, Optional ByVal ReportId As String = Nothing) Implements Renvetro.Core.Reports.IReporter.Go
        ReportsWindow = New ReportsWindow
        ReportsWindow.ReportGroups = ReportGroups
        ReportsWindow.Exporter = Exporter
        ReportsWindow.Printer = Printer
        ReportsWindow.Document = Document
        ReportsWindow.Reports = New Dictionary(Of ListViewItem, IReport)
        ' Icons are keyed by each data type's Id, so the list is cleared first to drop icons left
        ' from an earlier document.
        ReportsWindow.ImageList1.Images.Clear()
        If Document.DataItemInfo IsNot Nothing Then
            For Each itemType As DataType In Document.DataItemInfo.DataTypes
                ReportsWindow.ImageList1.Images.Add(itemType.Id, itemType.SmallImage)
            Next
        End If
        ReportsWindow.ListView1.BeginUpdate()
        For Each reportGroup As IReports In ReportGroups
            ' Each group is initialised with the document before its reports are read.
            reportGroup.Init(Document)
            ' A new GUID as the group key keeps the groups distinct even when two report groups
            ' share a name.
            Dim listGroup As ListViewGroup = ReportsWindow.ListView1.Groups.Add(Guid.NewGuid.ToString, reportGroup.Name)
            For Each report As IReport In reportGroup
                If report.Enabled Then
                    Dim listItem As New ListViewItem(report.Name)
                    listItem.Group = listGroup
                    ReportsWindow.ListView1.Items.Add(listItem)
                    ' This map lets the window find the report behind a selected list entry.
                    ReportsWindow.Reports.Add(listItem, report)
                    ' Every enabled report whose Key equals ReportId is preselected; when ReportId
                    ' is Nothing, nothing is selected.
                    If ReportId IsNot Nothing Then
                        If report.Key = ReportId Then
                            listItem.Selected = True
                        End If
                    End If
                End If
            Next
        Next
        ReportsWindow.ListView1.EndUpdate()
        ' ShowDialog blocks until the window closes, so disposing it and clearing the field happen
        ' afterwards.
        ReportsWindow.ShowDialog(Parent)
        ReportsWindow.Dispose()
        ReportsWindow = Nothing
    End Sub
End Class

Public Class ReportGroups
    Inherits List(Of IReports)
End Class

Public Class Reports
    Inherits List(Of IReport)
    Implements IReports

    ''' <summary>
    ''' Does nothing in this class; it is only here to satisfy IReports.
    ''' </summary>
    Public Sub Init(ByVal Document As Renvetro.Document.IDocument) Implements IReports.Init
    End Sub

    Private _Name As String
    Public Property Name() As String Implements IReports.Name
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
End Class
