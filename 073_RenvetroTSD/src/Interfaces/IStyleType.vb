' Provides inheritable style values. StyleType holds an optional own value, an optional parent of
' the same type and a default. Reading Value returns the own value once it is set, otherwise asks
' the parent, which may ask its own parent, and finally falls back to the default. The non-generic
' IStyleType base lets callers link a parent through SetParent without knowing T.
Namespace Interfaces
<Serializable()> _
Public Class IStyleType
    Public Overridable Sub SetParent(ByVal parent As Object)

    End Sub
End Class
<Serializable()> _
Public Class StyleType(Of T)
    Inherits IStyleType
    Public Parent As StyleType(Of T)
    Public DefaultValue As T
    Public ReadOnly Property HasBeenSet() As Boolean
        Get
            Return ValueSet
        End Get
    End Property
    ''' <summary>
    ''' Assignment is tracked apart from _Value, so setting Nothing, zero or the default still
    ''' counts as set and stops inheritance.
    ''' </summary>
    Private ValueSet As Boolean = False
    Private _Value As T = Nothing
    Public Sub New()

    End Sub
    Public Sub New(ByVal Parent As StyleType(Of T))
        Me.Parent = Parent
    End Sub
    Public Sub New(ByVal DefaultValue As T)
        Me.DefaultValue = DefaultValue
    End Sub
    Public Sub New(ByVal Parent As StyleType(Of T), ByVal DefaultValue As T)
        Me.Parent = Parent
        Me.DefaultValue = DefaultValue
    End Sub
    Public Property Value() As T
        Get
            ' Example: a child with no value whose parent holds 5 reads 5, and after Value is set
            ' to 0 the child reads 0 even though it still has a parent.
            If ValueSet Then
                Return _Value
            ElseIf Parent IsNot Nothing Then
                Return Parent.Value
            Else
                Return Me.DefaultValue
            End If
        End Get
        Set(ByVal value As T)
            ValueSet = True
            _Value = value
        End Set
    End Property
    Public Overrides Sub SetParent(ByVal parent As Object)
        ' CType throws if the object is not a StyleType of the same T, and passing Nothing removes
        ' the parent, so reads fall back to the default.
        Me.Parent = CType(parent, StyleType(Of T))
    End Sub
End Class
End Namespace
