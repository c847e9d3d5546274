Imports System.Xml.Serialization

Namespace HTML

    ''' <summary>
    ''' A TD element: its inline style (for example "text-align:right;width:25%") and its text.
    ''' </summary>
    <CLSCompliant(True)> _
    Public Class HTMLCell

        Private _style As String
        Private _text As String

        <XmlAttribute("style")> _
        Public Property Style() As String
            Get
                Return _style
            End Get
            Set(ByVal value As String)
                _style = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing for an empty cell read back.
        ''' </summary>
        <XmlText()> _
        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
            End Set
        End Property

    End Class

End Namespace
