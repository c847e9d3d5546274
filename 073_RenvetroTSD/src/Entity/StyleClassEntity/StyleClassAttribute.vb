' Represents one attribute of a style class, a name with one or more typed values, and lets
' callers pick values by their classified type. Values arrive either as a ready list or as a
' single string, which is wrapped in a StyleClassAttributeValue and classified there. Lookups scan
' the list in order and return the first match.
#Region " Imports "

Imports Renvetro.TSD.Interfaces

#End Region

Namespace Entity.StyleClassEntity
<Serializable()> Public Class StyleClassAttribute

#Region " Propeties "
    Public ReadOnly Property FirstValue() As StyleClassAttributeValue
        Get
            ' An empty list gives Nothing rather than an index error.
            If _AttributeValues.Count > 0 Then
                Return _AttributeValues(0)
            End If
            Return Nothing
        End Get
    End Property

    Public Property Name() As String
        Get
            ' Lower-cased on read only, so the stored name keeps its original casing and
            ' comparisons against Name should use lower case.
            Return _Name.ToLower
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Public Property StyleStates() As List(Of StyleStateBase)
    Public Property AttributeValues() As List(Of StyleClassAttributeValue)

    ''' <summary>
    ''' Linear scan for any value of the given type; if the list-taking constructor was given
    ''' Nothing, this throws.
    ''' </summary>
    Function HasTypeValue(ByVal type As StyleClassAttributeValueType) As Boolean
        For Each tValue As StyleClassAttributeValue In _AttributeValues
            If tValue.ValueType = type Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the earliest value of the given type, or Nothing if none matches; for values
    ''' classified Color, Size, Color, asking for Color yields the first of them.
    ''' </summary>
    Function GetFirstValueByType(ByVal type As StyleClassAttributeValueType) As StyleClassAttributeValue
        Dim tStyleVal As StyleClassAttributeValue = Nothing
        For Each tValue As StyleClassAttributeValue In _AttributeValues
            If tValue.ValueType = type Then
                tStyleVal = tValue
                Exit For
            End If
        Next
        Return tStyleVal
    End Function

#End Region

#Region " Fields "
    Private _Name As String
#End Region

#Region " Construction "

    ''' <summary>
    ''' The caller's list is stored as the same reference, so later changes the caller makes to it
    ''' show through here.
    ''' </summary>
    Sub New(ByVal Name As String, ByVal attributeValues As List(Of StyleClassAttributeValue))
        _StyleStates = New List(Of StyleStateBase)
        _Name = Name
        _AttributeValues = attributeValues
    End Sub

    Sub New(ByVal Name As String, ByVal value As String)
        _StyleStates = New List(Of StyleStateBase)
        _Name = Name
        _AttributeValues = New List(Of StyleClassAttributeValue)
        _AttributeValues.Add(New StyleClassAttributeValue(value))
    End Sub

#End Region
End Class
End Namespace
