' Edits a topic's paragraph formatting through four combo boxes bound to enum option lists.
' Assigning Settings fills each list and selects the wrapper's current values. Each later
' selection change writes the chosen enum straight back to the wrapper. The button saves the
' wrapper and then notifies Contentmodel with a "RemoveParagraphFormatting" message carrying the
' same settings, so both properties must be assigned before it is clicked.
Imports Renvetro.Data.ConvertEnumForBinding
Imports Renvetro.Data.Styles


Public Class TopicGeneral

    Private _settings As TopicSettingsWrapper
    Public Property Settings() As TopicSettingsWrapper
        Get
            Return _settings
        End Get
        Set(ByVal value As TopicSettingsWrapper)
            ' Cleared first so the SelectedIndexChanged events raised while binding and selecting
            ' below find Settings Nothing and write nothing back. A Nothing value leaves the
            ' editor detached.
            _settings = Nothing
            If value Is Nothing Then Return

            ' Items are shown by DisplayText and keyed by Value, so SelectedValue takes and
            ' returns the enum value itself.
            uxAlignment.DisplayMember = "DisplayText"
            uxAlignment.ValueMember = "Value"
            uxAlignment.DataSource = CreateList(New OptionsTopicAlignment, My.Resources.Options.ResourceManager)
            uxAlignment.SelectedValue = value.Alignment

            uxBeforeSpacing.DisplayMember = "DisplayText"
            uxBeforeSpacing.ValueMember = "Value"
            uxBeforeSpacing.DataSource = CreateList(New ParagraphSpacing, My.Resources.Options.ResourceManager)
            uxBeforeSpacing.SelectedValue = value.SpacingBefore

            uxAfterSpacing.DisplayMember = "DisplayText"
            uxAfterSpacing.ValueMember = "Value"
            ' This is a fresh list rather than the one bound to uxBeforeSpacing, so the two combos
            ' keep separate binding positions and select independently.
            uxAfterSpacing.DataSource = CreateList(New ParagraphSpacing, My.Resources.Options.ResourceManager)
            uxAfterSpacing.SelectedValue = value.SpacingAfter

            uxLineSpacing.DisplayMember = "DisplayText"
            uxLineSpacing.ValueMember = "Value"
            uxLineSpacing.DataSource = CreateList(New LineSpacing, My.Resources.Options.ResourceManager)
            uxLineSpacing.SelectedValue = value.LineSpacing
            ' Attached only after all four selections are made, which turns the change handlers
            ' back on.
            _settings = value
        End Set
    End Property

    Private Sub uxAlignment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxAlignment.SelectedIndexChanged
        ' SelectedValue comes from the bound Value member, so the cast yields the chosen enum
        ' member.
        If Settings IsNot Nothing Then Settings.Alignment = CType(uxAlignment.SelectedValue, OptionsTopicAlignment)
    End Sub

    Private Sub uxBeforeSpacing_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxBeforeSpacing.SelectedIndexChanged
        If Settings IsNot Nothing Then Settings.SpacingBefore = CType(uxBeforeSpacing.SelectedValue, ParagraphSpacing)
    End Sub

    Private Sub uxAfterSpacing_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxAfterSpacing.SelectedIndexChanged
        If Settings IsNot Nothing Then Settings.SpacingAfter = CType(uxAfterSpacing.SelectedValue, ParagraphSpacing)
    End Sub

    Private Sub uxLineSpacing_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxLineSpacing.SelectedIndexChanged
        If Settings IsNot Nothing Then Settings.LineSpacing = CType(uxLineSpacing.SelectedValue, LineSpacing)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Saves the settings first, then passes the same wrapper as the payload of the
        ' notification.
        Settings.Save()
        Contentmodel.OnUpdate(Me, New NotifyObserverEventArgs("RemoveParagraphFormatting", _settings))

    End Sub

    ''' <summary>
    ''' Receives the notification raised by Button1 and is not otherwise used here.
    ''' </summary>
    Private _contentmodel As ContentModel
    Public Property Contentmodel() As ContentModel
        Get
            Return _contentmodel
        End Get
        Set(ByVal value As ContentModel)
            _contentmodel = value
        End Set
    End Property
End Class
