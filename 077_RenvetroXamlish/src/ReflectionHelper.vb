Imports System.Reflection
Imports System.ComponentModel

''' <summary>
''' Finds and sets the public fields and properties that the reader names, by name.
''' </summary>
Public Class ReflectionHelper

    Public Class MemberNotFoundException
        Inherits ApplicationException

        Public Sub New(ByVal Type As Type, ByVal Name As String)
            MyBase.New("Member '" & Name & "' not found in " & Type.ToString)
        End Sub
    End Class

    ''' <summary>
    ''' A public field or property of that name; throws MemberNotFoundException when there is none.
    ''' </summary>
    Public Shared Function GetMemberInfo(ByVal [Object] As Object, ByVal Name As String) As MemberInfo
        Dim Type As Type = [Object].GetType
        Dim Members() As MemberInfo = Type.GetMember(Name, MemberTypes.Field Or MemberTypes.Property, BindingFlags.Public Or BindingFlags.Instance)
        If Members.Length = 0 Then Throw New MemberNotFoundException(Type, Name)
        Return Members(0)
    End Function

    ''' <summary>
    ''' The member that the class's DefaultProperty attribute names, or Nothing.
    ''' </summary>
    Public Shared Function GetDefaultMember(ByVal [Object] As Object) As MemberInfo
        Dim Attributes() As Object = [Object].GetType.GetCustomAttributes(GetType(DefaultPropertyAttribute), True)
        If Attributes.Length = 0 Then Return Nothing
        Dim Name As String = CType(Attributes(0), DefaultPropertyAttribute).Name
        If String.IsNullOrEmpty(Name) Then Return Nothing
        Return GetMemberInfo([Object], Name)
    End Function

    Public Shared Function GetMemberType(ByVal MemberInfo As MemberInfo) As Type
        If TypeOf MemberInfo Is FieldInfo Then Return CType(MemberInfo, FieldInfo).FieldType
        Return CType(MemberInfo, PropertyInfo).PropertyType
    End Function

    Public Shared Sub SetValue(ByVal [Object] As Object, ByVal MemberInfo As MemberInfo, ByVal Value As Object)
        If TypeOf MemberInfo Is FieldInfo Then
            CType(MemberInfo, FieldInfo).SetValue([Object], Value)
        Else
            CType(MemberInfo, PropertyInfo).SetValue([Object], Value, Nothing)
        End If
    End Sub

    Public Shared Function GetValue(ByVal [Object] As Object, ByVal MemberInfo As MemberInfo) As Object
        If TypeOf MemberInfo Is FieldInfo Then Return CType(MemberInfo, FieldInfo).GetValue([Object])
        Return CType(MemberInfo, PropertyInfo).GetValue([Object], Nothing)
    End Function

    Public Shared Function GetValue(ByVal [Object] As Object, ByVal Name As String) As Object
        Return GetValue([Object], GetMemberInfo([Object], Name))
    End Function

End Class

''' <summary>
''' Starts the reader on an object that already exists instead of a new one.
''' </summary>
Public Class ExistingInstanceActivator
    Implements IActivator

    Public Instance As Object

    Public Sub New(ByVal Instance As Object)
        Me.Instance = Instance
    End Sub

    Public Function GetStartingObject() As Object Implements IActivator.GetStartingObject
        Return Instance
    End Function
End Class
