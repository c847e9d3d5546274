' Evaluates a read-only fact by matching the Value of an inner Fact against an ordered list of
' Case entries, like a Select Case statement, and returning the Result of the first match. Add
' hooks each case, so a change inside any case's value or result is re-announced as a
' PropertyChanged for Value, and so is a Value change on the inner fact. CompareValues lets the
' match work across mismatched types by converting between strings, Booleans, enums and other
' convertible types.
Imports System.ComponentModel
Imports Renvetro.Fact
Public Class SelectCase
    Inherits ArrayList
    Implements INotifyPropertyChanged
    Implements ISimpleFact

    ''' <summary>
    ''' Holds one match value and its result. When either holds an object that raises
    ''' PropertyChanged, that object's changes are forwarded as a change of Value or Result, while
    ''' assigning the properties themselves raises nothing.
    ''' </summary>
    <DefaultProperty("Result")> _
    Public Class [Case]
        Implements INotifyPropertyChanged

        Public Property Value() As Object
            Get
                Return _value
            End Get
            Set(ByVal value As Object)
                _value = value
                If TypeOf value Is INotifyPropertyChanged Then
                    NotifyValue = value
                Else
                    NotifyValue = Nothing
                End If
            End Set
        End Property
        Private _value As Object

        Public Property Result() As Object
            Get
                Return _result
            End Get
            Set(ByVal value As Object)
                _result = value
                If TypeOf value Is INotifyPropertyChanged Then
                    NotifyResult = value
                Else
                    NotifyResult = Nothing
                End If
            End Set
        End Property
        Private _result As Object

        ''' <summary>
        ''' WithEvents field: assigning a new object unhooks the old one, so only the current
        ''' value's changes are forwarded.
        ''' </summary>
        Private WithEvents NotifyValue As INotifyPropertyChanged
        Private Sub NotifyResult_PropertyChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles NotifyResult.PropertyChanged
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Result"))
        End Sub

        Private WithEvents NotifyResult As INotifyPropertyChanged
        Private Sub NotifyValue_PropertyChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles NotifyValue.PropertyChanged
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Value"))
        End Sub

        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    End Class

    Dim _Fact As ISimpleFact
    ''' <summary>
    ''' The Fact setter reassigns this field, and because it is a WithEvents field, the previous
    ''' fact stops being listened to automatically.
    ''' </summary>
    Private WithEvents NotifyFact As INotifyPropertyChanged

    Public Property Fact() As ISimpleFact
        Get
            Return _Fact
        End Get
        Set(ByVal value As ISimpleFact)
            _Fact = value
            If TypeOf value Is INotifyPropertyChanged Then
                NotifyFact = value
            Else
                NotifyFact = Nothing
            End If
        End Set
    End Property

    Private Sub NotifiedPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles NotifyFact.PropertyChanged
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Value"))
    End Sub

    ''' <summary>
    ''' Every item must be a Case, or the cast throws. Fact must be set first, because its Value
    ''' decides whether a string case value is stored as a Boolean, with "1" becoming True and "0"
    ''' becoming False. A non-numeric string there throws from Integer.Parse.
    ''' </summary>
    Public Overrides Function Add(ByVal value As Object) As Integer
        Dim cas As [Case] = value
        AddHandler cas.PropertyChanged, AddressOf NotifiedPropertyChanged

        If TypeOf Fact.Value Is Boolean AndAlso TypeOf cas.Value Is String Then
            cas.Value = Convert.ToBoolean(Integer.Parse(cas.Value))
        End If

        Return MyBase.Add(value)
    End Function

    ''' <summary>
    ''' Always returns Nothing and ignores assignment.
    ''' </summary>
    Public Property ID As String Implements Renvetro.Fact.ISimpleFact.ID
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Property Value As Object Implements Renvetro.Fact.ISimpleFact.Value
        Get
            Dim Val = Fact.Value
            ' Cases are tried in list order and the first hit wins. A case with no Value matches
            ' anything, so it acts as the default and must come last. With no match the getter
            ' returns Nothing.
            For Each [Case] As [Case] In Me
                If [Case].Value Is Nothing Then
                    Value = [Case].Result
                    Exit For
                ElseIf CompareValues(Val, [Case].Value) Then
                    Value = [Case].Result
                    Exit For
                End If
            Next
        End Get
        Set(ByVal value As Object)
            Throw New ApplicationException("Can't set value on SelectCase")
        End Set
    End Property

    ''' <summary>
    ''' Compares two values after bringing them to a common type. An enum against a string compares
    ''' as integers, so a member with underlying value 2 equals "2". For other differing types,
    ''' Value2 is converted to Value1's type, so Double 5.0 against Integer 5 becomes 5. If that
    ''' cast is invalid, the reverse conversion is tried, and a format failure or a second invalid
    ''' cast means not equal.
    ''' </summary>
    Private Shared Function CompareValues(ByVal Value1, ByVal Value2) As Boolean
        If TypeOf Value1 Is Boolean AndAlso TypeOf Value2 Is String Then
            Value2 = Convert.ToBoolean(Integer.Parse(Value2))
        ElseIf TypeOf Value2 Is Boolean AndAlso TypeOf Value1 Is String Then
            Value1 = Convert.ToBoolean(Integer.Parse(Value1))
        ElseIf (TypeOf Value2 Is [Enum]) AndAlso (TypeOf Value1 Is String) Then
            Value1 = Convert.ToInt32(Value1)
            Value2 = Convert.ToInt32(Value2)
        ElseIf (TypeOf Value1 Is [Enum]) AndAlso (TypeOf Value2 Is String) Then
            Value1 = Convert.ToInt32(Value1)
            Value2 = Convert.ToInt32(Value2)
        ElseIf Not Value1.GetType Is Value2.GetType Then
            Try
                Value2 = Convert.ChangeType(Value2, Value1.GetType)
            Catch ex As FormatException
                Return False
            Catch ex As InvalidCastException
                Try
                    Value1 = Convert.ChangeType(Value1, Value2.GetType)
                Catch ex2 As InvalidCastException
                    Return False
                End Try
            End Try
        End If

        Return Value1.Equals(Value2)
    End Function

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
End Class

Public Enum EnumComparison
    Comparison_And = 0
    Comparison_Or = 1
End Enum
