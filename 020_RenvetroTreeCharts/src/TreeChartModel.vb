' Holds a tree chart's top-level node list and chart type, and turns the whole tree to and from
' XML text. Changes anywhere in the tree reach the model because each node collection forwards its
' members' Update events upward, and the model re-raises them as its own Update unless
' UseUpdateEvent is switched off. IsDirty and UseUpdateEvent are marked XmlIgnore, so neither
' survives a round trip. CreateTreechartModel builds a new model from XML, while Deserialize hands
' this existing instance to a helper.
Imports System
Imports System.IO
Imports System.Web
Imports System.Xml.Serialization
Imports Renvetro.Data

Public Class TreeChartModel

    Public Event Update(ByVal sender As Object)

    ''' <summary>
    ''' WithEvents lets NotifyUpdate use Handles; assigning a new collection through the Nodes
    ''' setter moves that handler to the new collection.
    ''' </summary>
    Private WithEvents _nodes As TreeChartNodeCollection
    Private _isDirty As Boolean
    Private _treeChartType As TreeChartType = TreeChartType.Organizational
    Private _useUpdateEvent As Boolean = True

    <XmlArray("TreeChartNodes"), XmlArrayItem("TreeChartNode")> _
    Public Property Nodes() As TreeChartNodeCollection
        Get
            ' Created with Nothing as parent, so top-level nodes end up with ParentNode set to
            ' Nothing when inserted.
            If _nodes Is Nothing Then
                _nodes = New TreeChartNodeCollection(Nothing)
            End If
            Return _nodes
        End Get
        Set(ByVal value As TreeChartNodeCollection)
            _nodes = value
        End Set
    End Property

    ''' <summary>
    ''' Stored under the element name "Value"; a model that has never been set reads as
    ''' Organizational.
    ''' </summary>
    <XmlElement("Value")> _
    Public Property TreeChartType() As TreeChartType
        Get
            Return _treeChartType
        End Get
        Set(ByVal value As TreeChartType)
            _treeChartType = value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property UseUpdateEvent() As Boolean
        Get
            Return _useUpdateEvent
        End Get
        Set(ByVal value As Boolean)
            _useUpdateEvent = value
        End Set
    End Property

    Public Sub Deserialize(ByVal serializedData As String)
        Dim helper As New Renvetro.Data.XMLSerializerHelper(Of TreeChartModel)(Me)
        helper.Deserialize(serializedData)
    End Sub
    Public Function Serialize() As String
        Dim helper As New Renvetro.Data.XMLSerializerHelper(Of TreeChartModel)(Me)
        Return helper.Serialize()
    End Function


    <XmlIgnore()> _
    Public Property IsDirty() As Boolean
        Get
            Return _isDirty
        End Get
        Set(ByVal value As Boolean)
            _isDirty = value
        End Set
    End Property

    Public Sub NotifyUpdate(ByVal sender As Object) Handles _nodes.Update
        ' With UseUpdateEvent False, tree changes still happen but listeners on the model hear
        ' nothing, for example during bulk edits.
        If UseUpdateEvent Then RaiseEvent Update(sender)
    End Sub

    Public Shared Function CreateTreechartModel(ByVal serializedData As String) As TreeChartModel
        ' Uses a plain XmlSerializer and returns a new instance; it does not touch any existing
        ' model.
        Dim ser As New System.Xml.Serialization.XmlSerializer(GetType(TreeChartModel))

        ' Text stored HTML-escaped is unescaped only when it starts with "&lt;", and only &lt;
        ' and &gt; are replaced. Passing Nothing throws here.
        If serializedData.StartsWith("&lt;") Then

            serializedData = Replace(serializedData, "&lt;", "<")
            serializedData = Replace(serializedData, "&gt;", ">")
        End If

        Dim sr As New StringReader(serializedData)
        Dim result As Object = ser.Deserialize(sr)
        sr.Close()


        Return result
    End Function
End Class
