Imports System.Xml.Serialization

''' <summary>
''' A chart of the plan. The chart itself is drawn from its definition and table range; the item
''' keeps its colour set and custom number format.
''' </summary>
<XmlRoot("ChartItem")> _
Public Class ChartItem
    Inherits PlanItem

    ''' <summary>
    ''' DefaultColors uses the plan's chart settings; the others match OptionsChartColorSets.
    ''' </summary>
    Public Enum ChartColorSets As Integer
        DefaultColors = 0
        Classic = 1
        Colorful = 2
        Sky = 3
        EarthTones = 4
        ModernBusiness = 5
        BrownSugar = 6
        Professional = 7
        SandAndSky = 8
        Simple = 9
        HighContrast = 10
    End Enum

    Private _chartColorSet As ChartColorSets = ChartColorSets.DefaultColors
    Private _useCustomFormat As Boolean
    Private _customFormat As String

    <XmlElement("ChartColorSet")> _
    Public Property ChartColorSet() As ChartColorSets
        Get
            Return _chartColorSet
        End Get
        Set(ByVal value As ChartColorSets)
            _chartColorSet = value
            OnPropertyChanged("ChartColorSet")
        End Set
    End Property

    <XmlElement("UseCustomFormat")> _
    Public Property UseCustomFormat() As Boolean
        Get
            Return _useCustomFormat
        End Get
        Set(ByVal value As Boolean)
            _useCustomFormat = value
            OnPropertyChanged("UseCustomFormat")
        End Set
    End Property

    <XmlElement("CustomFormat")> _
    Public Property CustomFormat() As String
        Get
            Return _customFormat
        End Get
        Set(ByVal value As String)
            _customFormat = value
            OnPropertyChanged("CustomFormat")
        End Set
    End Property

End Class
