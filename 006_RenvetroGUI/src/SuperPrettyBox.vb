' Exposes the heading, title, caption and description labels and the picture box as public
' properties, so that text, colour and image pass straight through to the child controls without
' storing any value of their own. Two setters do more than that. Setting the caption moves the
' picture just past the caption's right edge. Setting the image shows the picture box only while
' an image is present.
Partial Public Class SuperPrettyBox
    Inherits PrettyBox

    Public Property HeadingColor() As Color
        Get
            Return LabelHeading.ForeColor
        End Get
        Set(ByVal Value As Color)
            LabelHeading.ForeColor = Value
        End Set
    End Property

    Public Property TitleColor() As Color
        Get
            Return LabelTitle.ForeColor
        End Get
        Set(ByVal Value As Color)
            LabelTitle.ForeColor = Value
        End Set
    End Property

    Public Property CaptionColor() As Color
        Get
            Return LabelCaption.ForeColor
        End Get
        Set(ByVal Value As Color)
            LabelCaption.ForeColor = Value
        End Set
    End Property

    Public Property DescriptionColor() As Color
        Get
            Return LabelDescription.ForeColor
        End Get
        Set(ByVal Value As Color)
            LabelDescription.ForeColor = Value
        End Set
    End Property

    Public Property Heading() As String
        Get
            Return LabelHeading.Text
        End Get
        Set(ByVal Value As String)
            LabelHeading.Text = Value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return LabelTitle.Text
        End Get
        Set(ByVal Value As String)
            LabelTitle.Text = Value
        End Set
    End Property

    Public Property Caption() As String
        Get
            Return LabelCaption.Text
        End Get
        Set(ByVal Value As String)
            LabelCaption.Text = Value
            ' Keeps the picture 3 pixels right of the caption label, so a label ending at x=120
            ' puts the picture at x=123. The position is read right after the text changes, so it
            ' uses whatever width the label has at that moment.
            PictureBox1.Left = LabelCaption.Right + 3
        End Set
    End Property

    Public Property Description() As String
        Get
            Return LabelDescription.Text
        End Get
        Set(ByVal Value As String)
            LabelDescription.Text = Value
        End Set
    End Property

    Public Property Image() As Image
        Get
            Return PictureBox1.Image
        End Get
        Set(ByVal Value As Image)
            PictureBox1.Image = Value
            ' Hides the picture box when the image is Nothing and shows it again for any non-null
            ' image, so an empty slot takes no visible space.
            PictureBox1.Visible = (PictureBox1.Image IsNot Nothing)
        End Set
    End Property

End Class
