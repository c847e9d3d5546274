' Shows one chart from a document, chosen by a view combo (overview, monthly, optionally a
' second-year monthly, yearly) and a planned, actual or variance radio choice. The host sets the
' chart ids, Year2Setting, NavigationKey, Product and ImportKey, then calls Init, which fills the
' combo from a document setting and draws the first chart. The combo and radio handlers redraw
' only after Init has finished. The link raises Navigate with NavigationKey, and the import button
' runs the product's importer into the same document before redrawing.
Imports Renvetro.Documents.Fenbetix
Imports Renvetro.Charts.CFX
Imports Renvetro.Core.Import
Imports Renvetro.Events
Imports Renvetro.Documents
Imports Renvetro.Views
Imports Renvetro.Views.DNB
Imports Renvetro.Data.Services
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Spellcheck
Imports Renvetro.Review
Imports ValnoLix
Imports Renvetro.Core.Windows.Desktop
Imports System.Windows.Forms
Imports Renvetro.Data.Fenbetix.Services
Imports Renvetro.Document.Fenbetix
Imports Renvetro.Views.Common
Imports Renvetro.TreeCharts
Imports Renvetro.Document
Imports Renvetro.Core
Imports Renvetro.Core.Print
Imports Renvetro.Charts
Imports Renvetro.Data.Sections.Windows.Forms
Imports Renvetro.Data
Imports Renvetro.Data.Services.Spreadsheets
Imports ValnoLix.WebBrowser
Imports Renvetro.Core.Feature
Imports Renvetro.Data.Command
Imports Renvetro.Core.Reports
Imports Renvetro.Tables
Imports Renvetro.Tables.SSGear
Imports Renvetro.Core.HelpSystem
Imports Renvetro.Fact

Public Class Dashboard_PAV
    Implements IDashboardComponent, Renvetro.Views.INavigator

#Region "Fields"
    ''' <summary>
    ''' Starts True so change events fired while Init fills and selects the combo neither redraw nor
    ''' touch the radio buttons; Init clears it as its last step.
    ''' </summary>
    Private Initializing As Boolean = True


    Public NavigationKey As String
    Public Year2Setting As String

    Public ChartId_MonthlyPlanned As String
    Public ChartId_Monthly2Planned As String
    Public ChartId_MonthlyActual As String
    Public ChartId_MonthlyVariance As String

    Public ChartId_YearlyPlanned As String
    Public ChartId_YearlyActual As String
    Public ChartId_YearlyVariance As String

    Public Importer As IImporter
    Public Product As IProduct
    Public ImportKey As String
    Public ChartId_Overview As String

    Private Document As Renvetro.Document.IDocument

#End Region
    ''' <summary>
    ''' Does nothing until Init has stored a document, so events before Init cannot draw.
    ''' </summary>
    Private Sub RefreshChart()
        If Document IsNot Nothing Then
            ShowChart(Document, GetChartId, ChartDisplay)
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If Not Initializing Then
            ' Four items means the two-year layout, where index 2 is the second-year monthly view.
            ' That view and the overview only offer a planned chart, so Actual and Variance are
            ' unchecked and disabled. For example, in the list Overview, Monthly (1st year),
            ' Monthly (2nd year), Yearly, choosing index 2 forces Planned.
            If ComboBox1.SelectedIndex = 0 OrElse (ComboBox1.Items.Count = 4 AndAlso ComboBox1.SelectedIndex = 2) Then
                RadioButtonPlanned.Checked = True
                RadioButtonActual.Checked = False
                RadioButtonActual.Enabled = False
                RadioButtonVariance.Checked = False
                RadioButtonVariance.Enabled = False
            Else
                RadioButtonActual.Enabled = True
                RadioButtonVariance.Enabled = True
            End If
            RefreshChart()
        End If
    End Sub

    ''' <summary>
    ''' The index meaning depends on the item count. With three items, index 2 is Yearly. With four,
    ''' index 2 is the second-year monthly view and index 3 is Yearly. Actual and Variance treat
    ''' indexes 2 and 3 alike as yearly. The combo handler keeps Planned checked at index 2 in the
    ''' four-item layout. Returns Nothing if no radio button is checked.
    ''' </summary>
    Private Function GetChartId() As String
        If ComboBox1.SelectedIndex = 0 Then 'Overview
            Return ChartId_Overview
        ElseIf RadioButtonPlanned.Checked Then
            If ComboBox1.SelectedIndex = 1 Then
                Return ChartId_MonthlyPlanned
            ElseIf ComboBox1.SelectedIndex = 2 Then
                If ComboBox1.Items.Count = 4 Then
                    Return ChartId_Monthly2Planned
                Else
                    Return ChartId_YearlyPlanned
                End If
            ElseIf ComboBox1.SelectedIndex = 3 Then
                Return ChartId_YearlyPlanned
            End If
        ElseIf RadioButtonActual.Checked Then
            If ComboBox1.SelectedIndex = 1 Then
                Return ChartId_MonthlyActual
            ElseIf ComboBox1.SelectedIndex = 2 OrElse ComboBox1.SelectedIndex = 3 Then
                Return ChartId_YearlyActual
            End If
        ElseIf RadioButtonVariance.Checked Then
            If ComboBox1.SelectedIndex = 1 Then
                Return ChartId_MonthlyVariance
            ElseIf ComboBox1.SelectedIndex = 2 OrElse ComboBox1.SelectedIndex = 3 Then
                Return ChartId_YearlyVariance
            End If
        End If
        Return Nothing
    End Function

    Public Sub Init(ByVal Document As Renvetro.Document.IDocument) Implements IDashboardComponent.Init
        Me.Document = Document
        ComboBox1.Items.Clear()
        ComboBox1.Items.Add("Overview")
        ' The setting item is cast to ISimpleFact and its Value converted with CBool. A true value
        ' adds two monthly entries, giving four items in all.
        If CBool(DirectCast(Document.ContentModel.Data.SettingGroups.GetDataItem(Year2Setting, True), ISimpleFact).Value) Then
            ComboBox1.Items.Add("Monthly (1st year)")
            ComboBox1.Items.Add("Monthly (2nd year)")
        Else
            ComboBox1.Items.Add("Monthly")
        End If
        ComboBox1.Items.Add("Yearly")
        ' Initializing is still True here, so the change handler skips, and the overview is drawn
        ' by the explicit RefreshChart call.
        ComboBox1.SelectedIndex = 0
        RefreshChart()
        Initializing = False
    End Sub

#Region "Public Properties"
    Public Property Description As String Implements IDashboardComponent.Description

    Public Property Title As String Implements IDashboardComponent.Title

    ''' <summary>
    ''' Resets the selection to Overview on load. If Init has already run, the combo handler takes
    ''' the overview path, forcing Planned and redrawing.
    ''' </summary>
    Private Sub Dashboard_Sales_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ComboBox1.SelectedIndex = 0
    End Sub
#End Region

    ''' <summary>
    ''' One handler serves all three buttons. A switch raises CheckedChanged on both the cleared and
    ''' the newly checked button, so the chart may be redrawn twice.
    ''' </summary>
    Private Sub RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonPlanned.CheckedChanged, RadioButtonVariance.CheckedChanged, RadioButtonActual.CheckedChanged
        If Not Initializing Then
            RefreshChart()
        End If

    End Sub

#Region "INavigator"
    Public Event NavigateInDashboard As IDashboardComponent.NavigateInDashboardEventHandler Implements IDashboardComponent.NavigateInDashboard

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        RaiseEvent Navigate(Me, New NavigationEventArgs(NavigationKey))
    End Sub

    Public Event Navigate As Renvetro.Views.NavigateDelegate Implements Renvetro.Views.INavigator.Navigate

#End Region

#Region "IImportSource"

    Private Sub ButtonImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImport.Click
        ' The importer is read from the product at the click, once the plan is open, so its
        ' options bind that plan. The target document is set before Go so the import writes
        ' into this dashboard's document.
        Importer = Product.Importer
        Importer.TargetDocument = Document
        Importer.Go(Me, ImportKey, Nothing)
        ' Redraws after Go returns, so the chart is rebuilt from the document after the import.
        RefreshChart()
    End Sub

#End Region

End Class
