Imports System.Xml.Serialization
Imports Renvetro.TreeCharts

''' <summary>
''' A tree chart of the plan (organization chart or pyramid). The chart's model is kept in the
''' plan as its serialized XML in the Value element, and read back the first time Model is asked
''' for.
''' </summary>
<XmlRoot("TreeChartItem")> _
Public Class TreeChartItem
    Inherits PlanItem

    Private _modelData As String
    Private _model As TreeChartModel

    ''' <summary>
    ''' The serialized model. Setting it drops the model read from the old value.
    ''' </summary>
    <XmlElement("Value")> _
    Public Property ModelData() As String
        Get
            Return _modelData
        End Get
        Set(ByVal value As String)
            _modelData = value
            _model = Nothing
        End Set
    End Property

    ''' <summary>
    ''' The same model object is returned until ModelData changes, so edits made on it are what
    ''' the next save writes.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Model() As TreeChartModel
        Get
            If _model Is Nothing Then
                If String.IsNullOrEmpty(_modelData) Then
                    _model = New TreeChartModel
                Else
                    _model = TreeChartModel.CreateTreechartModel(_modelData)
                End If
            End If
            Return _model
        End Get
        Set(ByVal value As TreeChartModel)
            _model = value
        End Set
    End Property

    ''' <summary>
    ''' One top node carrying the item's title, for a chart that has no nodes yet.
    ''' </summary>
    Public Function CreateDefaultTreeChartNodeCollection() As TreeChartNodeCollection
        Dim nodes As New TreeChartNodeCollection(Nothing)
        Dim topNode As New TreeChartNode
        topNode.Title = Me.Title
        nodes.Add(topNode)
        Return nodes
    End Function

    ''' <summary>
    ''' The model, as edited, is written into ModelData before the item is serialized.
    ''' </summary>
    Public Overrides Sub Serialize(ByRef stream As System.IO.Stream)
        If _model IsNot Nothing Then
            _modelData = _model.Serialize()
        End If
        MyBase.Serialize(stream)
    End Sub

End Class
