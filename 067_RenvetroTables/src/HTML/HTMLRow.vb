Imports System.Collections.ObjectModel
Imports System.Xml.Serialization

Namespace HTML

    ''' <summary>
    ''' A TR element: its class, which names a table style such as "TableFirstRow", and its cells.
    ''' </summary>
    <CLSCompliant(True)> _
    Public Class HTMLRow

        Private _class As String
        Private _cells As New Collection(Of HTMLCell)

        <XmlAttribute("class")> _
        Public Property [Class]() As String
            Get
                Return _class
            End Get
            Set(ByVal value As String)
                _class = value
            End Set
        End Property

        <XmlElement("TD")> _
        Public ReadOnly Property Cells() As Collection(Of HTMLCell)
            Get
                Return _cells
            End Get
        End Property

    End Class

End Namespace
