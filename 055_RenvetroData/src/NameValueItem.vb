' Base for items that pair a name, kept as the ID, with a single value. The value reaches the XML
' through ValueSerializer as a Value element. A Type element carrying a legacy numeric code is
' mapped to a .NET type name, which tells ValueSerializer how to rebuild that value. Setting Value
' unwraps XML text or CDATA nodes and raises PropertyChanged unless the value is unchanged.
Imports Renvetro.Fact
Imports System.Xml.Serialization

<CLSCompliant(True)> _
Public MustInherit Class NameValueItem
    Inherits DataItem

    Private _originalData As String
    Private _editing As Boolean

    Protected Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The name is the item's ID.
    ''' </summary>
    Protected Sub New(ByVal name As String, ByVal value As Object)
        MyBase.New()
        Me.ID = name
        ' Goes through the overridden Value setter, so array unwrapping and the PropertyChanged
        ' notification apply here too.
        Me.Value = value
    End Sub

    Public Overrides Sub NotifyFactChanged(ByVal sender As Object, ByVal e As Fact.FactChangedEventArgs)
        MyBase.NotifyFactChanged(sender, e)
    End Sub

    Protected _value As Object

#Region " NameValueItem.Value "

    <XmlIgnore()> _
    Public Overrides Property Value() As Object
        Get
            Return _value
        End Get
        Set(ByVal Value As Object)
            Dim oldValue As Object
            oldValue = _value
            ' An array whose first element is an XmlText or XmlCDataSection node is replaced by
            ' that node's text, and the type code is mapped. Any other array is stored as it is.
            If TypeOf Value Is System.Array Then
                ' ad persistent object is returned by the system it should be one with its value array
                If TypeOf value(0) Is System.Xml.XmlText Then
                    _value = CType(value(0), Xml.XmlText).Value
                    CastValueToTypeVB6()
                Else
                    If TypeOf value(0) Is System.Xml.XmlCDataSection Then
                        _value = CType(value(0), Xml.XmlCDataSection).Value
                        CastValueToTypeVB6()
                    Else
                        _value = Value
                    End If
                End If
            Else
                _value = Value
            End If
            ' PropertyChanged is skipped only when old and new values are both non-Nothing and
            ' Equals: replacing 5 by 5 raises nothing, while Nothing to Nothing still raises it.
            If Not oldValue Is Nothing Then
                If Not _value Is Nothing Then
                    If oldValue.Equals(_value) Then
                        Exit Property
                    End If
                End If
            End If
            OnPropertyChanged("Value")
        End Set
    End Property

    <XmlElement("Value")> _
    Public Property ValueSerializer() As ObjectSerializer
        Get
            ' Each read wraps the current value in a new ObjectSerializer.
            Return New ObjectSerializer(_value)
        End Get
        Set(ByVal Value As ObjectSerializer)
            ' Without a TypeName, the mapped Type element is used, or System.String when none was
            ' read, so the Type element counts only if TypeVB6 was assigned before this setter
            ' ran. PropertyChanged is not raised here.
            If TypeOf Value Is ObjectSerializer Then
                If Value.TypeName Is Nothing Then
                    If Not _valueTypeVB6 Is Nothing Then
                        Value.TypeName = _valueTypeVB6
                    Else
                        Value.TypeName = "System.String"
                    End If
                End If
                _value = Value.GetValueAsObject
            Else
                Me._value = Value
            End If
        End Set
    End Property


    Protected _valueTypeVB6 As String

    <XmlElement("Type")> _
    Public Property TypeVB6() As String
        Get
            ' Always Nothing, so the Type element is read in but never written back.
            Return Nothing
        End Get
        Set(ByVal Value As String)
            _valueTypeVB6 = Value
            CastValueToTypeVB6()
        End Set
    End Property

    Private Sub CastValueToTypeVB6()
        ' Rewrites known codes to .NET type names, for example "11" to "System.Boolean" and "12"
        ' or "500" to "System.Xml.XmlElement". Names already mapped and unknown codes are left as
        ' they are, so repeated calls change nothing further.
        If Not _valueTypeVB6 Is Nothing Then
            Select Case _valueTypeVB6
                Case "11"
                    _valueTypeVB6 = "System.Boolean"
                Case "6", "14"
                    _valueTypeVB6 = "System.Decimal"
                Case "7"
                    _valueTypeVB6 = "System.DateTime"
                Case "5"
                    _valueTypeVB6 = "System.Double"
                Case "2"
                    _valueTypeVB6 = "System.Int32"
                Case "3"
                    _valueTypeVB6 = "System.Int32"
                Case "4"
                    _valueTypeVB6 = "System.Single"
                Case "8"
                    _valueTypeVB6 = "System.String"
                Case "12", "500"
                    _valueTypeVB6 = "System.Xml.XmlElement"
            End Select

        End If
    End Sub
#End Region

    Public Overrides Function ToString() As String
        ' DataItem.CompareTo compares ToString results, so these items sort by ID without regard
        ' to case.
        Return Me.ID
    End Function

End Class
