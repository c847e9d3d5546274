Imports System.IO
Imports System.Reflection
Imports System.Xml.Serialization

''' <summary>
''' Base of every rule element. Go raises CallService with the action itself, and the service
''' registered for the action's type name does the work and hands back the result.
''' </summary>
Public Class Action
    Implements IAction

    Public Event CallService As ActionServiceHandler Implements IAction.CallService

    Public Overridable Function Go() As Object Implements IAction.Go
        Dim e As New CallServiceEventArgs(Me)
        RaiseEvent CallService(Me, e)
        Return e.ReturnObject
    End Function

    Public Function Serialize() As String
        Dim writer As New StringWriter
        Dim serializer As New XmlSerializer(Me.GetType)
        serializer.Serialize(writer, Me)
        Return writer.ToString
    End Function

    Public Sub Serialize(ByRef stream As Stream)
        Dim serializer As New XmlSerializer(Me.GetType)
        serializer.Serialize(stream, Me)
    End Sub

    Public Sub Deserialize(ByVal serializedData As String)
        Deserialize(New StringReader(serializedData))
    End Sub

    Public Sub Deserialize(ByVal stream As Stream)
        Deserialize(New StreamReader(stream))
    End Sub

    ''' <summary>
    ''' A fresh object of the runtime type is read, then its fields, down to those of the base
    ''' classes, are copied onto this instance, so references to it stay valid. Fields that are
    ''' Nothing in the copy keep their values, as do the handlers of CallService.
    ''' </summary>
    Private Sub Deserialize(ByVal reader As TextReader)
        Dim serializer As New XmlSerializer(Me.GetType)
        Dim copy As Object = serializer.Deserialize(reader)
        Dim type As Type = Me.GetType
        While type IsNot Nothing
            For Each field As FieldInfo In type.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                Dim v As Object = field.GetValue(copy)
                If v IsNot Nothing Then field.SetValue(Me, v)
            Next
            type = type.BaseType
        End While
    End Sub

End Class

''' <summary>
''' Actions in document order. T narrows what the list holds: a trigger holds any action, a select
''' case only conditions.
''' </summary>
Public Class ActionCollection(Of T As Action)
    Inherits System.Collections.ObjectModel.Collection(Of T)

End Class
