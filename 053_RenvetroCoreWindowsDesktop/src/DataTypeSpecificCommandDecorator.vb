Imports Renvetro.Core
Imports Renvetro.Data
Imports Renvetro.Views
''' <summary>
''' Routes each PlanItem to the command registered for its DataGroup ID.
''' </summary>
Public Class DataTypeSpecificCommandDecorator
    Implements Renvetro.Views.ICommand

    ''' <summary>
    ''' Keyed by DataGroup ID. A PlanItem whose group has no entry throws KeyNotFoundException.
    ''' </summary>
    Public Commands As Dictionary(Of String, Renvetro.Views.ICommand) = New Dictionary(Of String, ICommand)

    Public Sub New(Id As String)
        _ID = Id
    End Sub
    ''' <summary>
    ''' Without an argument there is no data group, so the command reports disabled.
    ''' </summary>
    Public Function Enabled() As Boolean Implements ICommand.Enabled
        Return False
    End Function
    Public Function Enabled(args As Object) As Boolean Implements ICommand.Enabled
        'setting enabled to false 
        'will disable the toolbar command
        If TypeOf args Is PlanItem Then
            'only plan item commands have datagroup to determine value
            Dim datagroup As String = CType(args, PlanItem).DataGroup.ID
            ' A group without such a command (sections have no options) reports disabled.
            If Not Me.Commands.ContainsKey(datagroup) Then Return False
            'get the commands specific datatype state
            Return Me.Commands(datagroup).Enabled(args)
        End If
        ' Arguments that are not a PlanItem also report disabled.
        Return False
    End Function
    Public Sub Execute() Implements ICommand.Execute

    End Sub
    ''' <summary>
    ''' Arguments that are not a PlanItem do nothing.
    ''' </summary>
    Public Sub Execute(args As Object) Implements ICommand.Execute
        If TypeOf args Is PlanItem Then
            'only plan item commands have datagroup to determine value
            Dim datagroup As String = CType(args, PlanItem).DataGroup.ID
            'get the commands specific datatype state
            Me.Commands(datagroup).Execute(args)
        End If
    End Sub

    Private _ID As String
    Public Property ID As String Implements ICommand.ID
        Get
            Return _ID
        End Get
        Set(value As String)
            _ID = value
        End Set
    End Property
    Public Function State() As Boolean Implements ICommand.State
        Return False
    End Function

    Public Function Value() As Object Implements ICommand.Value
        Return Nothing
    End Function

    Public Event AfterExecute As ICommand.AfterExecuteEventHandler Implements ICommand.AfterExecute
End Class
