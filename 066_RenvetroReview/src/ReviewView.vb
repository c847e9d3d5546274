' Shows one Review in a user control. Assigning Review writes its description as HTML and passes
' its Success flag to the Success property, which switches the success and failure pictures, the
' result text and the help link. PropertyChanged events for "Success" from the held review take
' the same path, so the display follows later changes. The two panel handlers stretch each child
' of the flow panel to the panel's width.
Imports Renvetro.Document
<System.ComponentModel.DefaultProperty("Review")> Public Class ReviewView
    Inherits UserControl


    Public Property Review() As Review
        Get
            Return _Review
        End Get
        Set(ByVal value As Review)
            _Review = value
            HtmlViewDescription.Html = "<p><b>Review:</b> " & _Review.Description & "</p>"
            ' Must come after _Review is assigned, because the Success setter reads SuccessText or
            ' FailureText from it.
            Success = Me.Review.Success
        End Set
    End Property

    Public Property Success As Boolean
        Get
            Return _Success
        End Get
        Set(ByVal value As Boolean)
            _Success = value
            PictureBoxSuccess.Visible = _Success
            PictureBoxFailure.Visible = Not _Success
            If _Success Then
                HtmlViewResult.Html = "<p><b>Result:</b> " & _Review.SuccessText & "</p>"
                LinkLabelHelp.Visible = False
            Else
                HtmlViewResult.Html = "<p><b>Result:</b> " & _Review.FailureText & "</p>"
                ' The help link appears only on failure, and only when the review has a Help
                ' object.
                LinkLabelHelp.Visible = (_Review.Help IsNot Nothing)
            End If
        End Set
    End Property

    Private Sub LinkLabelHelp_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelHelp.LinkClicked
        ' This runs only while the link is visible, which the Success setter allows only when Help
        ' exists.
        _Review.Help.HandleEvent(sender, e)
    End Sub

    ''' <summary>
    ''' WithEvents moves the PropertyChanged subscription to each new review that is assigned.
    ''' </summary>
    Private WithEvents _Review As Review

    Private _Success As Boolean
    Private Sub _Review_PropertyChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _Review.PropertyChanged
        Select Case e.PropertyName
            ' Other property names are ignored, so a later Description change is not redrawn.
            Case "Success"
                Success = _Review.Success
        End Select
    End Sub

    Private Sub FlowLayoutPanel1_ClientSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlowLayoutPanel1.ClientSizeChanged
        Dim Control As Control
        For Each Control In FlowLayoutPanel1.Controls
            ' Example: a client width of 400 and a horizontal margin of 6 give each child a width
            ' of 394.
            Control.Width = FlowLayoutPanel1.ClientSize.Width - FlowLayoutPanel1.Margin.Horizontal
        Next
    End Sub

    ''' <summary>
    ''' Repeats the width rule when the font changes.
    ''' </summary>
    Private Sub FlowLayoutPanel1_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlowLayoutPanel1.FontChanged
        Dim Control As Control
        For Each Control In FlowLayoutPanel1.Controls
            Control.Width = FlowLayoutPanel1.ClientSize.Width - FlowLayoutPanel1.Margin.Horizontal
        Next
    End Sub
End Class
