' Shows one of up to three charts from a document, chosen by radio buttons, and offers a link that
' raises a navigation request. Init stores the document, hides the variance choice when it has no
' chart id, and then draws. Every radio change redraws through RefreshChart. Init must run first,
' because RefreshChart does nothing until a document is set.
Imports Renvetro.Core.Windows
Imports Renvetro.Charts.CFX.Windows.Forms
Imports System.Windows.Forms
Imports Renvetro.Charts.CFX
Imports ValnoLix
Imports ValnoLix.WebBrowser
Imports Renvetro.Views
Imports Renvetro.Document

Partial Public Class Dashboard_SimplePAV
    Implements IDashboardComponent, INavigator

    ''' <summary>
    ''' Passed in the Navigate event when the link is clicked.
    ''' </summary>
    Public NavigationKey As String

    Public ChartId_Planned As String
    Public ChartId_Actual As String
    Public ChartId_Variance As String

    Private Document As IDocument
    Private Sub RefreshChart()
        If (Document IsNot Nothing) Then
            ShowChart(Document, GetChartId, ChartDisplay)
        End If
    End Sub
    ''' <summary>
    ''' The buttons are checked in the order planned, actual, variance, and the first checked one
    ''' wins; if none is checked this returns Nothing.
    ''' </summary>
    Private Function GetChartId() As String

        If RadioButtonPlanned.Checked Then Return ChartId_Planned
        If RadioButtonActual.Checked Then Return ChartId_Actual
        If RadioButtonVariance.Checked Then Return ChartId_Variance

        Return Nothing
    End Function
    Public Sub Init(Document As IDocument) Implements IDashboardComponent.Init
        Me.Document = Document

        RadioButtonVariance.Visible = (Not String.IsNullOrEmpty(ChartId_Variance))

        ' Moves the link into the hidden button's slot so no gap is left.
        If (Not RadioButtonVariance.Visible) Then
            LinkLabel1.Left = RadioButtonVariance.Left
        End If

        RefreshChart()
    End Sub
    Public Property Description As String Implements IDashboardComponent.Description

    Public Property Title As String Implements IDashboardComponent.Title

    ''' <summary>
    ''' WinForms raises CheckedChanged on both the unchecked and the newly checked button, so one
    ''' switch redraws twice.
    ''' </summary>
    Private Sub RadioButton_CheckedChanged(sender As Object, e As System.EventArgs) Handles RadioButtonVariance.CheckedChanged, RadioButtonPlanned.CheckedChanged, RadioButtonActual.CheckedChanged
        RefreshChart()
    End Sub

    Public Event NavigateInDashboard As IDashboardComponent.NavigateInDashboardEventHandler Implements IDashboardComponent.NavigateInDashboard

    Public Event Navigate As NavigateDelegate Implements INavigator.Navigate

    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        RaiseEvent Navigate(Me, New NavigationEventArgs(NavigationKey))
    End Sub
End Class
