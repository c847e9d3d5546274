Partial Class GridBase
    Inherits System.Windows.Forms.UserControl

#Region "Windows Form Designer generated code "

    Private WithEvents DataGridView1 As New System.Windows.Forms.DataGridView
    Private WithEvents HtmlView1 As New Renvetro.HtmlContent.HtmlView
    Private WithEvents InsertButton1 As New System.Windows.Forms.Button

#End Region

End Class
