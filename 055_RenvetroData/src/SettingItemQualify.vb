' A setting that also acts as a rule. It carries a ConditionCollection of qualifiers, and every
' Evaluate overload returns whatever that collection's Evaluate returns. Its IRule ID is the base
' setting ID. An IsModified flag is set by Save and left alone by SaveInternal.
Imports System.Xml.Serialization
Imports Renvetro.Expert
Imports Renvetro.Fact

<XmlRoot("Setting")> _
Public Class SettingItemQualify
    Inherits SettingItem
    Implements IRule, IQualifiers

    Dim _isModified As Boolean
    Dim _qualifiers As New ConditionCollection

    Sub New()
        MyBase.New()
    End Sub

    Sub New(ByVal Name As String, ByVal Value As Object)
        MyBase.New(Name, Value)
    End Sub


#Region "Public Properties"
    ''' <summary>
    ''' Serialized as an IsModified element. Every assignment, even of the same value, raises the
    ''' property change notification.
    ''' </summary>
    <XmlElement("IsModified")> _
    Public Property IsModified() As Boolean
        Get
            Return _isModified
        End Get
        Set(ByVal Value As Boolean)
            _isModified = Value : Me.OnPropertyChanged("IsModified")

        End Set
    End Property
#End Region

#Region "IQualifiers"
    ''' <summary>
    ''' Every Evaluate overload calls through this collection, so assigning Nothing makes them throw
    ''' NullReferenceException.
    ''' </summary>
    Public Property Qualifiers() As ConditionCollection Implements IQualifiers.Qualifiers
        Get
            Return _qualifiers
        End Get
        Set(ByVal value As ConditionCollection)
            _qualifiers = value
        End Set
    End Property

    Public Function Evaluate(ByVal fact As IFact, ByVal actionServiceHandler As ActionServiceHandler) As Boolean Implements IQualifiers.Evaluate
        Return _qualifiers.Evaluate(fact, actionServiceHandler)
    End Function

    Public Function Evaluate(ByVal facts As IFactCollection, ByVal actionServiceHandler As ActionServiceHandler) As Boolean Implements IQualifiers.Evaluate
        Return _qualifiers.Evaluate(facts, actionServiceHandler)
    End Function

    Public Function Evaluate(ByVal actionServiceHandler As ActionServiceHandler) As Boolean Implements IQualifiers.Evaluate
        Return _qualifiers.Evaluate(actionServiceHandler)
    End Function

#End Region


#Region "Rule"
    ''' <summary>
    ''' A private explicit implementation, so IRule reads and writes the base ID, and the rule and
    ''' the setting cannot hold different IDs.
    ''' </summary>
    Private Property IRule_ID As String Implements IRule.ID
        Get
            Return MyBase.ID
        End Get
        Set(ByVal value As String)
            MyBase.ID = value
        End Set
    End Property
#End Region


    ''' <summary>
    ''' Sets IsModified before the base save, so the change notification fires first and the flag is
    ''' already True for whatever the base save writes.
    ''' </summary>
    Public Overrides Sub Save()
        IsModified = True
        MyBase.Save()
    End Sub

    ''' <summary>
    ''' Saves through the base without touching IsModified, so the flag keeps its current value.
    ''' </summary>
    Public Sub SaveInternal()
        MyBase.Save()
    End Sub


End Class
