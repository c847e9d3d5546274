Imports System.Windows.Forms
Imports Renvetro.Editor.Windows.Forms
Imports Renvetro.Views
Imports Xunit

''' <summary>
''' Checks that a ToolStripController runs the command whose ID is in a button's Tag. A click on
''' bold, made through PerformClick, runs its command. A tag naming no command runs nothing, and so
''' does a command whose enabled test returns False. After a click, the controller also sets each
''' button's Enabled from its command.
''' </summary>
Public Class ToolStripControllerTests

    <Fact>
    Public Sub ToolbarButtonRunsTheCommandNamedByItsTag()
        Dim ran As New List(Of String)
        Dim canPrint As Boolean = False
        Dim commands As New CommandCollection
        commands.Add(New CommandDelegator("bold", Sub() ran.Add("bold")))
        ' The first delegate is the enabled test; canPrint stays False, so print neither runs nor
        ' stays enabled.
        commands.Add(New CommandDelegator("print", Function() canPrint, Sub() ran.Add("print")))
        Dim strip As New ToolStrip
        Dim bold As New ToolStripButton With {.Tag = "bold"}
        Dim print As New ToolStripButton With {.Tag = "print"}
        Dim unknown As New ToolStripButton With {.Tag = "noSuchCommand"}
        strip.Items.AddRange({bold, print, unknown})
        Dim controller As New ToolStripController(commands, New List(Of ToolStrip) From {strip})

        bold.PerformClick()
        controller.NotifyButtonClick(unknown, EventArgs.Empty)
        controller.NotifyButtonClick(print, EventArgs.Empty)

        Assert.Equal({"bold"}, ran.ToArray())
        ' The refresh after a click greys out buttons whose command is disabled or missing.
        Assert.True(bold.Enabled)
        Assert.False(print.Enabled)
        Assert.False(unknown.Enabled)
    End Sub

End Class
