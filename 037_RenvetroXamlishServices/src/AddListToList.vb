' Flattens the items added to this list into another list when Bind is called. TargetObject must
' be an IList and must be set before Bind, since BindAdd adds every item straight to it.
Imports System.Collections
Imports System

Public Class AddListToList : Inherits ArrayList : Implements Xamlish.IBinding
    Dim _TargetMember As Reflection.MemberInfo
    Dim _TargetObject As IList

    Sub Bind() Implements Xamlish.IBinding.Bind
        BindAdd(Me)
    End Sub

    Private Sub BindAdd(ByVal List As IList)
        For Each Item As Object In List
            If TypeOf Item Is IList Then
                ' Nested lists are walked recursively and never added whole, so only their
                ' non-list items reach the target.
                BindAdd(Item)
            Else
                _TargetObject.Add(Item)
            End If
        Next
    End Sub

    Public Property TargetMember() As System.Reflection.MemberInfo Implements Xamlish.IBinding.TargetMember
        Get
            Return _TargetMember
        End Get
        Set(ByVal value As System.Reflection.MemberInfo)
            _TargetMember = value
        End Set
    End Property

    Public Property TargetObject() As Object Implements Xamlish.IBinding.TargetObject
        Get
            Return _TargetObject
        End Get
        Set(ByVal value As Object)
            _TargetObject = CType(value, IList)
        End Set
    End Property
End Class
