''' <summary>
''' Org chart options: the default font, the one org chart setting, picked in a font dialog. On OK
''' the settings are saved and the content model told with "TreechartOptions".
''' </summary>
Public Class TreechartOptionsCommand
    Inherits OptionsCommand

    Public Sub New(ByVal id As String, ByVal contentModel As ContentModel, ByVal settings As ISettingItemCollection)
        MyBase.New(id, contentModel, settings)
    End Sub

    Protected Overrides ReadOnly Property Title() As String
        Get
            Return "Org Chart Options"
        End Get
    End Property

    Protected Overrides ReadOnly Property UpdateMessage() As String
        Get
            Return "TreechartOptions"
        End Get
    End Property

    ''' <summary>
    ''' This builds one page, keyed "font", by hand: a label showing the current default font and a
    ''' button that opens a font picker. The wrapper the page edits is the value returned.
    ''' </summary>
    Protected Overrides Function AddPages(ByVal dialog As OptionsDialog) As DataItem
        Dim wrapper As New OrgChartSettingsWrapper(Settings)
        Dim fontLabel As New Label
        fontLabel.Font = wrapper.DefaultFont.Font
        fontLabel.Text = wrapper.DefaultFont.Name & ", " & wrapper.DefaultFont.Size
        fontLabel.Dock = DockStyle.Top
        Dim change As New Button
        change.Text = "Font..."
        change.Dock = DockStyle.Top
        ' The handler captures wrapper, fontLabel and dialog. Only OK in the picker writes the new
        ' font into the wrapper and refreshes the label; Cancel leaves both unchanged.
        AddHandler change.Click, Sub()
                                     Using fonts As New FontDialog
                                         fonts.Font = wrapper.DefaultFont.Font
                                         If fonts.ShowDialog(dialog) = DialogResult.OK Then
                                             wrapper.DefaultFont.Font = fonts.Font
                                             fontLabel.Font = fonts.Font
                                             fontLabel.Text = wrapper.DefaultFont.Name & ", " & wrapper.DefaultFont.Size
                                         End If
                                     End Using
                                 End Sub
        Dim page As New Panel
        page.Controls.Add(change)
        ' Docking runs in reverse order of addition, so the label, added last, docks first at the
        ' top and the button sits below it.
        page.Controls.Add(fontLabel)
        dialog.AddPage("font", "Font", page)
        Return wrapper
    End Function
End Class
