' Table content node that stores its table as a string, along with a width and a 2nd-year flag.
' Because it implements IAlternateViewPublishNode, the visitor asks its factory for 2nd-year,
' actual and variance siblings when a section is open.
Imports System
Imports System.Xml.Serialization
Imports Renvetro.Data


<XmlRoot("PublishTableNode")> Public Class PublishTableNode : Inherits PublishNode : Implements IAlternateViewPublishNode

    Public Sub New()
        MyBase.new()
    End Sub
    Public Sub New(ByVal id As String, ByVal title As String, ByVal dataItemTypeName As String)
        MyBase.New(id, title, dataItemTypeName)
    End Sub

    Private _width As Double
    Private _table As String
    ''' <summary>
    ''' False by default, marking the primary view; serialized as the element Is2ndYear.
    ''' </summary>
    Private _is2ndYear As Boolean = False
    
    <XmlElement("Table")> Public Property Table() As String
        Get
            Return _table
        End Get
        Set(ByVal Value As String)
            _table = Value
        End Set
    End Property

    Public Property Width() As Double
        Get
            Return _width
        End Get
        Set(ByVal Value As Double)
            _width = Value
        End Set
    End Property

    <XmlElement("Is2ndYear")> Public Property Is2ndYear() As Boolean Implements IAlternateViewPublishNode.Is2ndYear
        Get
            Return _is2ndYear
        End Get
        Set(ByVal Value As Boolean)
            _is2ndYear = Value
        End Set
    End Property
End Class
