' Builds the tree-chart editor's format toolbar for the ToolStripFactoryBase contract. Both
' GetDefaultToolStrips overloads end in CreateDefaultToolStrip. That method fills either the strip
' given to the constructor or a new one, names it, and appends the rename, insert, delete and move
' buttons in a fixed order. It then sets magenta as the transparent color on every button.
Imports Renvetro.Editor.Windows.Forms
Public Class WrappedTreeviewToolstripFactory
  Inherits ToolStripFactoryBase

  ''' <summary>
  ''' The stored strip is filled in place instead of a new one being created, and its existing items
  ''' stay ahead of the added buttons.
  ''' </summary>
  Public Sub New(ByVal existingToolStrip As ToolStrip)
    MyBase.New()
    _existingToolstrip = existingToolStrip
  End Sub

  ''' <summary>
  ''' Leaves the stored strip Nothing, so each CreateDefaultToolStrip call builds a new ToolStrip.
  ''' </summary>
  Public Sub New()
  End Sub
  Private _existingToolstrip As ToolStrip

  ''' <summary>
  ''' Returns a list holding exactly one strip, the result of CreateDefaultToolStrip.
  ''' </summary>
  Public Overrides Function GetDefaultToolStrips() As System.Collections.Generic.List(Of ToolStrip)
    Dim temp As ToolStrip
    temp = Nothing
    GetDefaultToolStrips = New System.Collections.Generic.List(Of ToolStrip)
    GetDefaultToolStrips.Add(CreateDefaultToolStrip())

  End Function


  ''' <summary>
  ''' The binding list, caption and member names are ignored, so the result matches the
  ''' parameterless overload.
  ''' </summary>
  Public Overrides Function GetDefaultToolStrips(ByVal list As System.ComponentModel.IBindingList, ByVal navigationCaption As String, ByVal displayMember As String, ByVal valueMember As String) As System.Collections.Generic.List(Of ToolStrip)
    Return GetDefaultToolStrips()

  End Function

  Public Function CreateDefaultToolStrip() As ToolStrip
    If _existingToolstrip Is Nothing Then
      CreateDefaultToolStrip = New ToolStrip
    Else
      CreateDefaultToolStrip = _existingToolstrip
    End If
    ' The name is set even on a supplied strip, replacing its previous name.
    CreateDefaultToolStrip.Name = "FormatToolStrip"
    CreateDefaultToolStrip.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Rename", "rename", My.Resources.ResourcesTreeChartEditor.rename, "Rename..."))
    CreateDefaultToolStrip.Items.Add(New ToolStripSeparator)
    CreateDefaultToolStrip.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Insert", "insertName", My.Resources.ResourcesTreeChartEditor.insert, "Insert name..."))
    CreateDefaultToolStrip.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Delete", "delete", My.Resources.ResourcesTreeChartEditor.delete, "Delete"))

    CreateDefaultToolStrip.Items.Add(New ToolStripSeparator)
    CreateDefaultToolStrip.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("MoveLeft", "promote", My.Resources.ResourcesTreeChartEditor.moveleft, "Promote"))

    CreateDefaultToolStrip.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("MoveRight", "demote", My.Resources.ResourcesTreeChartEditor.moveright, "Demote"))
    CreateDefaultToolStrip.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("MoveDown", "moveDown", My.Resources.ResourcesTreeChartEditor.movedown, "Move down"))
    CreateDefaultToolStrip.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("MoveUp", "moveUp", My.Resources.ResourcesTreeChartEditor.moveup, "Move up"))
    ' Only buttons are changed and separators are skipped, which also covers any buttons a
    ' supplied strip already held.
    Dim tsr As ToolStripItem
    For Each tsr In CreateDefaultToolStrip.Items
      If TypeOf tsr Is ToolStripButton Then
        tsr.ImageTransparentColor = Color.Magenta
      End If
    Next

  End Function

End Class
