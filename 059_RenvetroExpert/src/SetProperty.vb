Imports System.Xml.Serialization

''' <summary>
''' Sets a property of a fact and saves it (SetPropertyService). Written as
''' &lt;SetProperty FactID="PlanSettings/x" PropertyName="Value" Value="1"/&gt;.
''' </summary>
<XmlRoot("SetProperty")> _
Public Class SetProperty
    Inherits Action

    ''' <summary>
    ''' The group and id are kept apart but written only as one FactID attribute through LongFactId.
    ''' </summary>
    Private _factGroup As String
    Private _factID As String
    Private _propertyName As String
    ''' <summary>
    ''' Held as the raw attribute text. No conversion to the target property's type takes place in
    ''' this class.
    ''' </summary>
    Private _value As String

    <XmlIgnore()> _
    Public Property FactGroup() As String
        Get
            Return _factGroup
        End Get
        Set(ByVal value As String)
            _factGroup = value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property FactId() As String
        Get
            Return _factID
        End Get
        Set(ByVal value As String)
            _factID = value
        End Set
    End Property

    ''' <summary>
    ''' The getter builds the attribute with Condition.JoinLongID, and the setter fills both fields
    ''' through Condition.SplitLongID. Setting "PlanSettings/x" therefore also changes what
    ''' FactGroup and FactId return. Code that sets FactGroup or FactId directly changes the
    ''' serialized FactID in turn.
    ''' </summary>
    <XmlAttribute("FactID")> _
    Public Property LongFactId() As String
        Get
            Return Condition.JoinLongID(_factGroup, _factID)
        End Get
        Set(ByVal value As String)
            Condition.SplitLongID(value, _factGroup, _factID)
        End Set
    End Property

    ''' <summary>
    ''' Names the property of the fact that receives Value.
    ''' </summary>
    <XmlAttribute("PropertyName")> _
    Public Property PropertyName() As String
        Get
            Return _propertyName
        End Get
        Set(ByVal value As String)
            _propertyName = value
        End Set
    End Property

    <XmlAttribute("Value")> _
    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property

End Class

''' <summary>
''' Runs another trigger by ID (TriggerService). Written as &lt;PerformTrigger TriggerID="g/t"/&gt;.
''' </summary>
<XmlRoot("PerformTrigger")> _
Public Class PerformTrigger
    Inherits Action

    ''' <summary>
    ''' Stored apart like SetProperty's fact parts and joined only for the TriggerID attribute.
    ''' </summary>
    Private _triggerGroup As String
    Private _triggerID As String

    <XmlIgnore()> _
    Public Property TriggerGroup() As String
        Get
            Return _triggerGroup
        End Get
        Set(ByVal value As String)
            _triggerGroup = value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property TriggerID() As String
        Get
            Return _triggerID
        End Get
        Set(ByVal value As String)
            _triggerID = value
        End Set
    End Property

    ''' <summary>
    ''' Round trip through Condition.JoinLongID and SplitLongID, so "g/t" written here is split into
    ''' TriggerGroup and TriggerID on read.
    ''' </summary>
    <XmlAttribute("TriggerID")> _
    Public Property LongTriggerID() As String
        Get
            Return Condition.JoinLongID(_triggerGroup, _triggerID)
        End Get
        Set(ByVal value As String)
            Condition.SplitLongID(value, _triggerGroup, _triggerID)
        End Set
    End Property

End Class
