''' <summary>
''' Final wizard step titled "Ready to Export", whose one checkbox carries the view-after-export
''' choice the export options read when it advances. ViewText relabels the checkbox, and AllowView
''' only hides or shows it, so ViewAfterExport still returns its checked state while hidden.
''' </summary>
Public Class FinishExport

    Public Sub New()
        InitializeComponent()

        Title = "Ready to Export"
    End Sub

    Private _AllowView As Boolean = True

    Public Property ViewText() As String
        Get
            Return CheckBox1.Text
        End Get
        Set(ByVal value As String)
            CheckBox1.Text = value
        End Set
    End Property

    Public Property ViewAfterExport() As Boolean
        Get
            Return CheckBox1.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBox1.Checked = value
        End Set
    End Property

    Public Property AllowView() As Boolean
        Get
            Return _AllowView
        End Get
        Set(ByVal Value As Boolean)
            _AllowView = Value
            CheckBox1.Visible = Value
        End Set
    End Property
End Class
