Imports System.ComponentModel
Imports System.Windows.Forms

''' <summary>
''' Opens the properties dialog that fits the item: topics, tables, charts and org charts each
''' have their own. The dialog gets InternalCommands (print options, chart options, sections) for
''' its buttons. Does nothing when Item is Nothing or of another kind.
''' </summary>
Public Class PropertiesCommand
    Implements Renvetro.Views.ICommand

    Public Item As PlanItem
    Public InternalCommands As New Renvetro.Views.CommandCollection

    Public Event Save(ByVal sender As Object, ByVal e As CancelEventArgs)
    Public Event AfterExecute As Renvetro.Views.ICommand.AfterExecuteEventHandler Implements Renvetro.Views.ICommand.AfterExecute
    Private _id As String

    Public Sub New(ByVal commandId As String)
        ID = commandId
    End Sub

    Public Sub Execute() Implements Renvetro.Views.ICommand.Execute
        If Item Is Nothing Then Return
        Dim dlg As IPropertiesDialog = CreatePropertiesDialog(Item)
        If dlg Is Nothing Then Return
        dlg.InternalCommands = InternalCommands
        dlg.Item = Item
        ' Only OK saves. The dialog's Item is read back, since a chart dialog copies the edited
        ' title onto the item there. Setting e.Cancel skips only Item.Save.
        If dlg.ShowDialog() = DialogResult.OK Then
            Item = dlg.Item
            Dim e As New CancelEventArgs
            RaiseEvent Save(Me, e)
            If Not e.Cancel Then
                Item.Save()
            End If
        End If
        RaiseEvent AfterExecute(Me)
    End Sub

    Private Shared Function CreatePropertiesDialog(ByVal item As PlanItem) As IPropertiesDialog
        If TypeOf item Is TextItem Then Return New TopicItemPropertiesDialog
        If TypeOf item Is TableItem Then Return New TableItemPropertiesDialog
        If TypeOf item Is ChartItem Then Return New ChartItemPropertiesDialog
        If TypeOf item Is TreeChartItem Then Return New TreechartItemPropertiesDialog
        Return Nothing
    End Function

    ''' <summary>
    ''' Args that are not a PlanItem keep the previously assigned Item and still run.
    ''' </summary>
    Public Sub Execute(ByVal args As Object) Implements Renvetro.Views.ICommand.Execute
        If TypeOf args Is PlanItem Then
            Item = DirectCast(args, PlanItem)
        End If
        Execute()
    End Sub

    Public Function Enabled() As Boolean Implements Renvetro.Views.ICommand.Enabled
        Return True
    End Function

    Public Function Enabled(ByVal args As Object) As Boolean Implements Renvetro.Views.ICommand.Enabled
        Return Enabled()
    End Function

    Public Property ID() As String Implements Renvetro.Views.ICommand.ID
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public Function State() As Boolean Implements Renvetro.Views.ICommand.State
        Return False
    End Function

    Public Function Value() As Object Implements Renvetro.Views.ICommand.Value
        Return Nothing
    End Function
End Class
