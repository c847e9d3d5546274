' Extends IDesktop for a Windows Forms host, adding RegisterMenuItem, which takes a ToolStripItem
' and returns one, and a nested full-screen-change delegate type.
Imports Renvetro.Data.Command
Imports Renvetro.Collections
Imports Renvetro.Data
Imports Renvetro.Core.Events
Imports Renvetro.Core.Print
Imports Renvetro.Core.Feature
Imports Renvetro.Core.HelpSystem

Public Interface IWindowsDesktop
    Inherits IDesktop


    Function RegisterMenuItem(ByVal MenuItem As ToolStripItem) As ToolStripItem

    Delegate Sub FullScreenChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

End Interface
