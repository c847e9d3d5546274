Imports Renvetro.Data.Sections

''' <summary>
''' Publishing settings of the plan's sections: general settings and numbering, fonts, header,
''' footer, margins and tables, one tab each. The section is picked from the navigation strip.
''' The pages write into the section as they are edited; OK saves every section shown, Cancel
''' puts each one back as it was.
''' </summary>
Public Class SectionDialog
    Inherits System.Windows.Forms.Form

    Public ContentModel As Renvetro.Data.ContentModel
    Public Sections As Renvetro.Data.IDataItemCollection

    Friend WithEvents Tabs As New TabControl
    Friend General As New GeneralSettingsControl
    Friend Fonts As New FontsControl
    Friend Header As New HeadersFootersControl
    Friend Footer As New HeadersFootersControl
    Friend Margins As New MarginsControl
    Friend Tables As New TablesControl
    Friend WithEvents NavigationComboBox As ToolStripComboBox
    Private ButtonOk As New Button
    Private ButtonCancel As New Button
    Private _item As SectionItem
    Private Originals As New Dictionary(Of String, KeyValuePair(Of SectionItem, String))

    Public Sub New()
        Text = "Section Options"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(700, 380)
        Header.HeaderOrFooter = HeadersFootersControl.HeaderOrFooterEnum.Header
        Footer.HeaderOrFooter = HeadersFootersControl.HeaderOrFooterEnum.Footer
        AddPage("general", "General", General)
        AddPage("fonts", "Fonts", Fonts)
        AddPage("headers", "Header", Header)
        AddPage("footers", "Footer", Footer)
        AddPage("margins", "Margins", Margins)
        AddPage("tables", "Tables", Tables)
        Tabs.Dock = DockStyle.Fill
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
        ButtonCancel.Text = "Cancel"
        ButtonCancel.DialogResult = DialogResult.Cancel
        ButtonOk.Text = "OK"
        ButtonOk.DialogResult = DialogResult.OK
        buttons.Controls.AddRange(New Control() {ButtonCancel, ButtonOk})
        Controls.Add(Tabs)
        Controls.Add(buttons)
        AcceptButton = ButtonOk
        CancelButton = ButtonCancel
    End Sub

    Private Sub AddPage(ByVal key As String, ByVal title As String, ByVal page As Control)
        Dim tab As New TabPage(title)
        tab.Name = key
        page.Dock = DockStyle.Fill
        tab.Controls.Add(page)
        Tabs.TabPages.Add(tab)
    End Sub

    ''' <summary>
    ''' Puts the strip that lists the sections above the pages. Sections must be set first.
    ''' </summary>
    Public Sub InitializeToolstripNavigation()
        Dim list As New System.ComponentModel.BindingList(Of SectionItem)
        For Each section As SectionItem In Sections
            list.Add(section)
        Next
        ' The pages edit these same sections: a list reset on each edit would move the strip to
        ' another section (or none) and the pages' next writes would land there.
        list.RaiseListChangedEvents = False
        Dim strip As ToolStrip = New ToolStripFactory().GetDefaultToolStrips(list, "Section:", "Title", "ID")(0)
        NavigationComboBox = strip.Items.OfType(Of ToolStripComboBox).First
        strip.Dock = DockStyle.Top
        Controls.Add(strip)
        strip.SendToBack()
    End Sub

    ''' <summary>
    ''' The section shown on every page.
    ''' </summary>
    Public Property Item() As SectionItem
        Get
            Return _item
        End Get
        Set(ByVal value As SectionItem)
            If value Is Nothing Then Return
            ' A section shown again may come as another copy (the strip keeps its own): the copy
            ' takes the edits made so far and is the one saved or put back on closing.
            If Not Originals.ContainsKey(value.LongID) Then
                Originals.Add(value.LongID, New KeyValuePair(Of SectionItem, String)(value, value.Serialize))
            ElseIf Originals(value.LongID).Key IsNot value Then
                value.Deserialize(Originals(value.LongID).Key.Serialize)
                Originals(value.LongID) = New KeyValuePair(Of SectionItem, String)(value, Originals(value.LongID).Value)
            End If
            General.Item = value
            Fonts.Item = value
            Header.Item = value
            Footer.Item = value
            Margins.Item = value
            Tables.Item = value
            _item = value
            ' The strip lists its own copies of the sections, so they are matched by id.
            If NavigationComboBox IsNot Nothing Then
                NavigationComboBox.ComboBox.SelectedValue = value.ID
            End If
        End Set
    End Property

    ''' <summary>
    ''' Opens the page named by the context ("general", "fonts", "headers", "footers", "margins"
    ''' or "tables").
    ''' </summary>
    Public WriteOnly Property Context() As String
        Set(ByVal value As String)
            If value IsNot Nothing AndAlso Tabs.TabPages.ContainsKey(value) Then
                Tabs.SelectedTab = Tabs.TabPages(value)
            End If
        End Set
    End Property

    Private Sub NavigationComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles NavigationComboBox.SelectedIndexChanged
        Dim selected As SectionItem = TryCast(NavigationComboBox.ComboBox.SelectedItem, SectionItem)
        If selected IsNot Nothing AndAlso _item IsNot Nothing AndAlso selected.LongID <> _item.LongID Then
            Validate()
            Item = selected
        End If
    End Sub

    Private Sub SectionDialog_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        For Each section As KeyValuePair(Of SectionItem, String) In Originals.Values
            If DialogResult = DialogResult.OK Then
                section.Key.Save()
            Else
                section.Key.Deserialize(section.Value)
            End If
        Next
        Originals.Clear()
    End Sub

End Class
