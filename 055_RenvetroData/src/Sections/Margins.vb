Namespace Sections
''' <summary>
''' Page margins and content indent, in inches according to the constructor comments.
''' </summary>
Public Class Margins : Inherits DataItem
#Region " Private fields "

    Private _top As Single
    Private _left As Single
    Private _right As Single
    Private _bottom As Single
    ''' <summary>
    ''' Both constructors leave the content indent at a quarter inch, because neither one sets it.
    ''' </summary>
    Private _contentIndent As Single = 0.25

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Parameterless constuctor sets the default page margin
    ''' values to 1 inch for the left and top, 0.5 inch for
    ''' the right and bottom margins.  The default margin unit is
    ''' inches.
    ''' </summary>
    Public Sub New()
        Me.Top = 1.0
        Me.Left = 1.0
        Me.Right = 0.5
        Me.Bottom = 0.5
    End Sub 'New

    ''' <summary>
    ''' Initializes an instance of the Margins class with the specified
    ''' margin values.  The default unit of measure is inches.
    ''' </summary>
    Public Sub New(ByVal topMargin As Single, ByVal leftMargin As Single, _
            ByVal rightMargin As Single, ByVal bottomMargin As Single)

        Me.Top = topMargin
        Me.Left = leftMargin
        Me.Right = rightMargin
        Me.Bottom = bottomMargin
    End Sub 'New

#End Region

#Region " Public Properties "

    <System.Xml.Serialization.XmlElement("Top")> _
    Public Property Top() As Single
        Get
            Return Me._top
        End Get
        Set(ByVal Value As Single)
            Me._top = Value
            OnPropertyChanged("Top")
        End Set
    End Property


    <System.Xml.Serialization.XmlElement("Left")> _
    Public Property Left() As Single
        Get
            Return Me._left
        End Get
        Set(ByVal Value As Single)
            Me._left = Value
            OnPropertyChanged("Left")
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("Right")> _
  Public Property Right() As Single
        Get
            Return Me._right
        End Get
        Set(ByVal Value As Single)
            Me._right = Value
            OnPropertyChanged("Right")
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("Bottom")> _
    Public Property Bottom() As Single
        Get
            Return Me._bottom
        End Get
        Set(ByVal Value As Single)
            Me._bottom = Value
            OnPropertyChanged("Bottom")
        End Set
    End Property

    ''' <summary>
    ''' Like the four margins, this setter raises PropertyChanged, so PageSetup passes
    ''' on changes to it.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("ContentIndent")> _
    Public Property ContentIndent() As Single
        Get
            Return Me._contentIndent
        End Get
        Set(ByVal Value As Single)
            Me._contentIndent = Value
            OnPropertyChanged("ContentIndent")
        End Set
    End Property

#End Region
End Class
End Namespace
