''' <summary>
''' A label-backed view: Text reads and writes the inner label, and setting Font applies the same
''' font to both the control and the label.
''' </summary>
Public Class View_Text

    Public Overrides Property Text() As String
        Get
            Return Label1.Text
        End Get
        Set(ByVal value As String)
            Label1.Text = value
        End Set
    End Property

    Public Overrides Property Font() As System.Drawing.Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            MyBase.Font = value
            Label1.Font = value
        End Set
    End Property
End Class
