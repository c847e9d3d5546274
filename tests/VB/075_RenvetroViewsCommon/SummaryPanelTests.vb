Imports System.Drawing
Imports System.Windows.Forms
Imports Renvetro.Views.Common
Imports Renvetro.Wizard
Imports Xunit

Public Class SummaryPanelTests

    ''' <summary>
    ''' A subclass is the way to reach SuperSummary and drive its wizard forward from the test.
    ''' </summary>
    Private Class ShowingPanel
        Inherits SummaryPanel
        Public Sub ShowFirstStep()
            SuperSummary.WizardController.GoNext()
        End Sub
    End Class

    ' Showing a step whose field lies below the visible area scrolls the panel until the field's
    ' bottom is at the panel's bottom.
    <Fact>
    Public Sub ShownFieldIsScrolledIntoSight()
        Using Form As New Form With {.ClientSize = New Size(700, 500)}
            ' The panel is 300 tall, and the field's bottom is 210 inside its step view, so where
            ' it ends up depends on the scrolling.
            Dim Panel As New ShowingPanel With {.Location = New Point(0, 100), .Size = New Size(680, 300)}
            Form.Controls.Add(Panel)
            Dim Field As New Button With {.Top = 180, .Height = 30}
            Dim View As New WizardStepView With {.Key = "First", .Title = "First"}
            View.Controls.Add(Field)
            Dim Steps As New WizardSteps
            Steps.Add(View)
            Panel.Wizard = Steps
            Form.Show()
            Panel.ShowFirstStep()
            ' The field's bottom edge, in panel coordinates, has to equal the panel's client
            ' height, that is, sit exactly at the panel's bottom.
            Assert.Equal(Panel.ClientSize.Height, Panel.PointToClient(Field.PointToScreen(New Point(0, Field.Height))).Y)
        End Using
    End Sub

End Class
