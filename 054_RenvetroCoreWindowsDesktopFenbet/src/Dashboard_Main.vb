' A dashboard page that shows three charts from a document and offers a link beside each to jump
' to a related tab. The host sets the three chart ids before calling Init, which hands each id
' with its chart control to ShowChart. Each link raises NavigateInDashboard carrying that chart's
' tab key. On load, each chart's title panel is padded on the right by its link's width and made
' visible.
Imports Renvetro.Charts
Public Class Dashboard_Main
    Implements IDashboardComponent

    ''' <summary>
    ''' Ids read by Init, one per chart control, so they must be set before Init runs.
    ''' </summary>
    Public Chart1Id As String
    Public Chart2Id As String
    Public Chart3Id As String

    ''' <summary>
    ''' Tab keys sent in NavigateInDashboard when the matching link is clicked; an unset key is sent
    ''' as Nothing.
    ''' </summary>
    Public Chart1TabKey As String
    Public Chart2TabKey As String
    Public Chart3TabKey As String

    Public Sub Init(ByVal Document As Renvetro.Document.IDocument) Implements IDashboardComponent.Init

        ShowChart(Document, Chart1Id, Chart1)
        ShowChart(Document, Chart2Id, Chart2)
        ShowChart(Document, Chart3Id, Chart3)

    End Sub

    Public Property Description As String Implements IDashboardComponent.Description
    Public Property Title As String Implements IDashboardComponent.Title
    Public Event NavigateInDashboard As IDashboardComponent.NavigateInDashboardEventHandler Implements IDashboardComponent.NavigateInDashboard

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        RaiseEvent NavigateInDashboard(Me, New NavigateInDashboardEventArgs(Chart1TabKey))
    End Sub
    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        RaiseEvent NavigateInDashboard(Me, New NavigateInDashboardEventArgs(Chart2TabKey))
    End Sub
    Private Sub LinkLabel3_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        RaiseEvent NavigateInDashboard(Me, New NavigateInDashboardEventArgs(Chart3TabKey))
    End Sub

    Private Sub Dashboard_Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '' to ensure space for the "more' link. we pad the longTitle Panel for every chart
        With Chart1

            ' Only the right padding changes, set to the link's width so the title stops short of
            ' the link; for example, a link 40 pixels wide gives a right padding of 40.
            With .LongTitlePanel
                Dim p As Padding = .Padding
                .Padding = New Padding(p.Left, p.Top, LinkLabel1.Width, p.Bottom)
            End With

            .LongTitlePanel.Visible = True

        End With
        With Chart2
            With .LongTitlePanel
                Dim p As Padding = .Padding
                .Padding = New Padding(p.Left, p.Top, LinkLabel2.Width, p.Bottom)
            End With

            .LongTitlePanel.Visible = True
        End With
        With Chart3
            With .LongTitlePanel
                Dim p As Padding = .Padding
                .Padding = New Padding(p.Left, p.Top, LinkLabel3.Width, p.Bottom)
            End With

            .LongTitlePanel.Visible = True
        End With
    End Sub
End Class
