' Builds the Windows Forms tool strips and combo boxes for the spreadsheet control on top of
' ToolStripFactoryBase, whose CreateToolstripWithPadding and CreateNavigationToolStrip supply the
' strips. Both GetDefaultToolStrips overloads return the format strip first and the standard strip
' second; the bound-list overload also appends a navigation strip with Properties and Notes
' buttons. Buttons come from ToolstripMenuItemFactory.CreateToolStripItem, whose second argument
' is a lower-case ID; copy, cut, paste, undo, redo, currency and percent are the same strings
' CommandFactory uses as command IDs.
Imports Renvetro.Editor

Namespace Windows.Forms
''' <summary>
''' This is a factory for the menus and toolstrips of the Spreadsheet Control.
''' </summary>
''' <remarks></remarks>
Public Class ToolStripFactory
    Inherits Renvetro.Editor.Windows.Forms.ToolStripFactoryBase
    ''' <summary>
    ''' Overridden GetDefaultToolStrips
    ''' </summary>
    ''' <returns>List(Of ToolStrip)</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetDefaultToolStrips() As System.Collections.Generic.List(Of System.Windows.Forms.ToolStrip)
        Dim navigationToolStrip As System.Windows.Forms.ToolStrip = Nothing
        Dim standardToolStrip As System.Windows.Forms.ToolStrip = Nothing

        'Create the new list
        Dim strips As New List(Of System.Windows.Forms.ToolStrip)

        ' Callers receive the strips in this order: the format strip at index 0 and the standard
        ' strip at index 1.
        strips.Add(Me.CreateFormatToolStrip)
        strips.Add(Me.CreateStandardToolStrip)

        Return strips
    End Function

    ''' <summary>
    ''' Overridden GetDefaultToolStrips
    ''' </summary>
    ''' <returns>List(Of ToolStrip)</returns>
    ''' <remarks>
    ''' This overload sets up a navigation toolstrip.
    ''' </remarks>
    Public Overrides Function GetDefaultToolStrips(ByVal list As System.ComponentModel.IBindingList, ByVal navigationCaption As String, ByVal displayMember As String, ByVal valueMember As String) As System.Collections.Generic.List(Of System.Windows.Forms.ToolStrip)
        'Create the new list
        Dim strips As New List(Of System.Windows.Forms.ToolStrip)

        strips.Add(Me.CreateFormatToolStrip)
        strips.Add(Me.CreateStandardToolStrip)

        ' The strip goes into the list before its extra buttons are added. The list holds a
        ' reference to the same ToolStrip object, so the two buttons added afterwards still appear
        ' after the items the base method created.
        Dim navigationToolStrip As System.Windows.Forms.ToolStrip = Me.CreateNavigationToolStrip(list, navigationCaption, displayMember, valueMember)
        strips.Add(navigationToolStrip)
        navigationToolStrip.Items.Add(Renvetro.Editor.Windows.Forms.ToolstripMenuItemFactory.CreateToolStripItem(Of System.Windows.Forms.ToolStripButton)("Properties", "properties", My.Resources.ResourcesTableEditor.Properties, "Table Properties"))
        navigationToolStrip.Items.Add(Renvetro.Editor.Windows.Forms.ToolstripMenuItemFactory.CreateToolStripItem(Of System.Windows.Forms.ToolStripButton)("Notes", "notes", My.Resources.ResourcesTableEditor.Note, "Table Notes"))

        Return strips
    End Function

    ''' <summary>
    ''' Create Toolstrip with standard padding
    ''' </summary>
    ''' <returns>ToolStrip</returns>
    ''' <remarks>
    ''' Create Toolstrip with standard padding
    ''' </remarks>
    Public Function CreateStandardToolStrip() As System.Windows.Forms.ToolStrip
        Dim strip As System.Windows.Forms.ToolStrip = Me.CreateToolstripWithPadding

        strip.Name = "StandardToolStrip"

        strip.Items.Add(Renvetro.Editor.Windows.Forms.ToolstripMenuItemFactory.CreateToolStripItem(Of System.Windows.Forms.ToolStripButton)("Copy", "copy", My.Resources.ResourcesTableEditor.Copy, "Copy"))
        strip.Items.Add(Renvetro.Editor.Windows.Forms.ToolstripMenuItemFactory.CreateToolStripItem(Of System.Windows.Forms.ToolStripButton)("Cut", "cut", My.Resources.ResourcesTableEditor.Cut, "Cut"))
        strip.Items.Add(Renvetro.Editor.Windows.Forms.ToolstripMenuItemFactory.CreateToolStripItem(Of System.Windows.Forms.ToolStripButton)("Paste", "paste", My.Resources.ResourcesTableEditor.Paste, "Paste"))
        ' The separator splits the clipboard buttons from undo and redo. It is not a
        ' ToolStripButton, so the loop below leaves it alone.
        strip.Items.Add(New System.Windows.Forms.ToolStripSeparator)
        strip.Items.Add(Renvetro.Editor.Windows.Forms.ToolstripMenuItemFactory.CreateToolStripItem(Of System.Windows.Forms.ToolStripButton)("Undo", "undo", My.Resources.ResourcesTableEditor.Undo, "Undo"))
        strip.Items.Add(Renvetro.Editor.Windows.Forms.ToolstripMenuItemFactory.CreateToolStripItem(Of System.Windows.Forms.ToolStripButton)("Redo", "redo", My.Resources.ResourcesTableEditor.Redo, "Redo"))

        Dim item As System.Windows.Forms.ToolStripItem
        ' This loop runs after every item is added, so each of the five buttons gets magenta as
        ' its transparent color, and magenta pixels in its image are not drawn.
        For Each item In strip.Items
            If TypeOf item Is System.Windows.Forms.ToolStripButton Then
                item.ImageTransparentColor = Color.Magenta
            End If
        Next

        Return strip
    End Function

    ''' <summary>
    ''' Create Toolstrip with standard padding
    ''' </summary>
    ''' <returns>ToolStrip</returns>
    ''' <remarks>
    ''' Create Toolstrip with standard padding
    ''' </remarks>
    Public Function CreateFormatToolStrip() As System.Windows.Forms.ToolStrip
        Dim strip As System.Windows.Forms.ToolStrip = Me.CreateToolstripWithPadding

        strip.Name = "FormatToolStrip"

        strip.Items.Add(Renvetro.Editor.Windows.Forms.ToolstripMenuItemFactory.CreateToolStripItem(Of System.Windows.Forms.ToolStripButton)("Currency", "currency", My.Resources.ResourcesTableEditor.Currency, "Currency"))
        strip.Items.Add(Renvetro.Editor.Windows.Forms.ToolstripMenuItemFactory.CreateToolStripItem(Of System.Windows.Forms.ToolStripButton)("Percent", "percent", My.Resources.ResourcesTableEditor.Percent, "Percent"))
        Return strip
    End Function

    Public Function CreateFontNameToolStripComboBox(ByVal name As String, ByVal commandID As String) As System.Windows.Forms.ToolStripComboBox

        Dim comboBoxItem As New System.Windows.Forms.ToolStripComboBox

        comboBoxItem.Tag = commandID

        With comboBoxItem
            ' .Font.Size is read from the combo box's current font before the new Font replaces
            ' it, so only the family changes to Arial and the size stays the default.
            .Font = New Font("Arial", .Font.Size, FontStyle.Regular)
            .Width = 175
            ' AutoSize is turned off so the fixed Width of 175 is kept instead of being recomputed
            ' from the content.
            .AutoSize = False
            ' DropDownList lets the user only pick an entry from the list, never type a font name.
            .DropDownStyle = ComboBoxStyle.DropDownList
        End With


        'Populate with fonts
        Using fonts As New System.Drawing.Text.InstalledFontCollection
            Dim family As FontFamily
            ' Families lists the fonts installed on this machine. Only each name string is kept,
            ' so the collection can be disposed at End Using once the loop ends.
            For Each family In fonts.Families
                comboBoxItem.Items.Add(family.Name)
            Next
        End Using

        Return comboBoxItem

    End Function

    Public Function CreateFontSizeToolStripComboBox(ByVal name As String, ByVal commandID As String) As System.Windows.Forms.ToolStripComboBox

        Dim comboBoxItem As New System.Windows.Forms.ToolStripComboBox

        comboBoxItem.Tag = commandID

        With comboBoxItem
            ' Keeps the default family and size and only forces the Regular style.
            .Font = New Font(.Font.FontFamily, .Font.Size, FontStyle.Regular)
            .Width = 50
            .AutoSize = False
            .DropDownStyle = ComboBoxStyle.DropDownList
        End With

        'Populate with font sizes
        comboBoxItem.Items.Add(8)
        ' Sizes are added as Integer values, not strings, so a selected entry such as 12 comes
        ' back from SelectedItem as a boxed Integer 12.
        comboBoxItem.Items.Add(10)
        comboBoxItem.Items.Add(12)
        comboBoxItem.Items.Add(14)
        comboBoxItem.Items.Add(18)
        comboBoxItem.Items.Add(24)
        comboBoxItem.Items.Add(36)

        Return comboBoxItem

    End Function
End Class
End Namespace
