' Builds the tool strips and items that the controller works with. ToolStripFactoryBase leaves the
' default tool strip lists to subclasses. It supplies helpers for a navigation strip made of a
' strip with one pixel of bottom padding, an optional caption label, and a drop-down-list combo
' bound to a list. ToolstripMenuItemFactory creates items whose Tag holds a command ID, which is
' the key ToolStripController uses to find the command to run and to refresh the item's state.
Imports System.ComponentModel

Imports Renvetro.Views


Namespace Windows.Forms
    Public MustInherit Class ToolStripFactoryBase
        Implements IToolStripFactory
        Public MustOverride Function GetDefaultToolStrips() As System.Collections.Generic.List(Of System.Windows.Forms.ToolStrip) Implements IToolStripFactory.GetDefaultToolStrips
        Public MustOverride Function GetDefaultToolStrips(ByVal list As System.ComponentModel.IBindingList, ByVal navigationCaption As String, ByVal displayMember As String, ByVal valueMember As String) As System.Collections.Generic.List(Of System.Windows.Forms.ToolStrip) Implements IToolStripFactory.GetDefaultToolStrips

        ''' <summary>
        ''' The strip is named NavigationToolStrip. A caption that is Nothing or empty adds no
        ''' label, leaving the combo box as the only item.
        ''' </summary>
        Public Function CreateNavigationToolStrip(ByVal list As System.ComponentModel.IBindingList, ByVal navigationCaption As String, ByVal displayMember As String, ByVal valueMember As String) As System.Windows.Forms.ToolStrip
            Dim toolStrip As System.Windows.Forms.ToolStrip = CreateToolstripWithPadding()
            toolStrip.Name = "NavigationToolStrip"
            If Not navigationCaption Is Nothing AndAlso navigationCaption <> "" Then
                Dim caption As New System.Windows.Forms.ToolStripLabel(navigationCaption)
                toolStrip.Items.Add(caption)
            End If
            Dim cb As System.Windows.Forms.ToolStripComboBox = CreatNavigationComboBox(Nothing, list, displayMember, valueMember)
            toolStrip.Items.Add(cb)
            Return toolStrip
        End Function

        ''' <summary>
        ''' Returns a BindableToolstripComboBox typed as its base class, which
        ''' ToolStripController.NavigationHandler recognizes. With AutoSize off the width stays
        ''' fixed at 175, while the open list is 280 wide. DropDownList allows only entries from the
        ''' bound list, so no free text reaches the command or navigation handlers.
        ''' </summary>
        Public Function CreatNavigationComboBox(ByVal caption As String, ByVal list As System.ComponentModel.IBindingList, ByVal displayMember As String, ByVal valueMember As String) As System.Windows.Forms.ToolStripComboBox
            Dim combo As New BindableToolstripComboBox()
            With combo
                ' Changes the family to Arial but keeps the current font size.
                .Font = New System.Drawing.Font("Arial", .Font.Size, System.Drawing.FontStyle.Regular)
                .Width = 175
                .DropDownWidth = 280
                .AutoSize = False
                .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            End With
            With combo.ComboBox
                ' Binding DataSource shows each list entry through DisplayMember and takes its
                ' value from ValueMember.
                .DataSource = list
                .DisplayMember = displayMember
                .ValueMember = valueMember
            End With
            Return combo
        End Function

        ''' <summary>
        ''' Keeps the default left, top and right padding and sets only the bottom to 1 pixel.
        ''' </summary>
        Public Function CreateToolstripWithPadding() As System.Windows.Forms.ToolStrip
            Dim toolStrip As New System.Windows.Forms.ToolStrip()

            With toolStrip
                .Padding = New System.Windows.Forms.Padding(toolStrip.Padding.Left, toolStrip.Padding.Top, toolStrip.Padding.Right, 1)
            End With

            Return toolStrip
        End Function
    End Class

    Public Class ToolstripMenuItemFactory
        ''' <summary>
        ''' Tag carries commandID, which ToolStripController uses to look up the command when the
        ''' item is clicked and to refresh its Checked state.
        ''' </summary>
        Public Shared Function CreateToolStripRadioButtonMenuItem(ByVal name As String, ByVal commandID As String, ByVal text As String, ByVal toolTipText As String) As ToolStripRadioButtonMenuItem
            Dim item As New ToolStripRadioButtonMenuItem()
            With item
                .Name = name
                .Tag = commandID
                .Text = text
                .ToolTipText = toolTipText
            End With
            Return item
        End Function

        ''' <summary>
        ''' Activator.CreateInstance(Of T) needs a public parameterless constructor; T has no New
        ''' constraint, so a type without one fails only at runtime. The three overloads differ only
        ''' in whether Text and Image are set.
        ''' </summary>
        Public Shared Function CreateToolStripItem(Of T As System.Windows.Forms.ToolStripItem)(ByVal name As String, ByVal commandID As String, ByVal image As System.Drawing.Bitmap, ByVal toolTipText As String) As T
            Dim item As T = Nothing
            item = System.Activator.CreateInstance(Of T)()
            With item
                .Name = name
                .Tag = commandID
                .Image = image
                .ToolTipText = toolTipText
            End With
            Return item
        End Function

        Public Shared Function CreateToolStripItem(Of T As System.Windows.Forms.ToolStripItem)(ByVal name As String, ByVal commandID As String, ByVal text As String, ByVal image As System.Drawing.Bitmap, ByVal toolTipText As String) As T
            Dim item As T = Nothing
            item = System.Activator.CreateInstance(Of T)()
            With item
                .Name = name
                .Tag = commandID
                .Image = image
                .Text = text
                .ToolTipText = toolTipText
            End With
            Return item
        End Function

        Public Shared Function CreateToolStripItem(Of T As System.Windows.Forms.ToolStripItem)(ByVal name As String, ByVal commandID As String, ByVal text As String, ByVal toolTipText As String) As T
            Dim item As T = Nothing
            item = System.Activator.CreateInstance(Of T)()
            With item
                .Name = name
                .Tag = commandID
                .Text = text
                .ToolTipText = toolTipText
            End With
            Return item
        End Function
    End Class
End Namespace
