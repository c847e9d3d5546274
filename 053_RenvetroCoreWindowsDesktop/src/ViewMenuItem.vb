Imports System.Windows.Forms
Imports Renvetro.Views
Imports Renvetro.Data

''' <summary>
''' ToolStripMenuItem being used for the menu for viewing 
''' the different nodes in the folder tree of a Windows 
''' Desktop.
''' </summary>
Public Class ViewMenuItem
    Inherits ToolStripMenuItem
    Implements INavigator
    Public NodeId As String
    ''' <summary>
    ''' Title and LongID are copied once here, so later changes to the outline node do not
    ''' update this item.
    ''' </summary>
    Public Sub New(ByVal OutlineNode As Renvetro.Data.IOutlineNode)
        With OutlineNode
            MyBase.Text = .Title
            Me.NodeId = .LongID
        End With
    End Sub

    Private Sub ViewMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        ' The node id and current text travel with the event; the second argument is always
        ' Nothing.
        RaiseEvent Navigate(Me, New NavigationEventArgs(Me.NodeId, Nothing, MyBase.Text))
    End Sub

#Region " INavigator Implementation "
    Public Event Navigate As Views.NavigateDelegate Implements Views.INavigator.Navigate
#End Region

End Class
