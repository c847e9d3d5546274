''' <summary>
''' An outline of steps that selects items and raises ShowItem for a chosen entry.
''' </summary>
Public Interface IWizardOutline

    Event ShowItem(sender As Object, e As WizardOutlineShowItemEventArgs)
    Sub Clear()
    Property OutlineItems() As IWizardSteps
    Sub SelectItem(Item As IWizardStep)
    Sub UnSelectItem()

End Interface
