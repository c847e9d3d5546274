Imports C1.Win.C1Preview
Imports C1.C1Preview
Public Class C1PreviewDialog

    Private WithEvents closeItem As ToolStripItem

    Private WithEvents _c1PrintDocument As C1PrintDocument

    ''' <summary>
    ''' The document is attached when the form is first shown or activated rather than on load,
    ''' after DoEvents lets the form paint, and it is reassigned each time the form is activated.
    ''' </summary>
    Private Sub C1PreviewDialog_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated, Me.Shown
        If Not C1PrintDocument Is Nothing Then
            Application.DoEvents()
            Me.C1PrintPreviewControl1.Document = C1PrintDocument
        End If
    End Sub

    Private Sub C1PreviewDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The close button is added to the navigation toolbar at load, and the WithEvents field
        ' routes its Click to closeItem_Click.
        Me.closeItem = CType(C1PrintPreviewControl1.ToolBars.Navigation, C1PrintPreviewControl.PreviewToolBar).ToolStrip.Items.Add("Close Print Preview")
    End Sub

    Private Sub closeItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles closeItem.Click
        Me.Close()
    End Sub

    Public Property C1PrintDocument() As C1PrintDocument
        Get
            Return Me._c1PrintDocument
        End Get
        Set(ByVal value As C1PrintDocument)
            Me._c1PrintDocument = value
        End Set
    End Property
End Class
