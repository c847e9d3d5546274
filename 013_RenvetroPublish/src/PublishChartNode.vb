' Chart node for a published document, adding a second-year view flag to the image node it extends
' and serializing it as "Is2ndYear".
Imports System.Xml.Serialization
<XmlRoot("PublishChartNode")> _
Public Class PublishChartNode
    Inherits PublishImageNode
    Implements IAlternateViewPublishNode

    Private _chartFormat As String
    Private _is2ndYear As Boolean = False

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal id As String, ByVal title As String, ByVal dataItemTypeName As String)
        MyBase.New(id, title, dataItemTypeName)
    End Sub
    ''' <summary>
    ''' Satisfies IAlternateViewPublishNode and defaults to False.
    ''' </summary>
    <XmlElement("Is2ndYear")> _
    Public Property Is2ndYear As Boolean Implements IAlternateViewPublishNode.Is2ndYear
        Get
            Return _is2ndYear
        End Get
        Set(ByVal value As Boolean)
            _is2ndYear = value
        End Set
    End Property


End Class
