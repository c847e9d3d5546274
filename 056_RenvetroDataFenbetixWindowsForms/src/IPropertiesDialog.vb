''' <summary>
''' Contract for a modal dialog that holds one plan item and a command collection.
''' </summary>
Public Interface IPropertiesDialog
    Function ShowDialog() As System.Windows.Forms.DialogResult
    Property Item() As Renvetro.Data.PlanItem
    Property InternalCommands() As Renvetro.Views.CommandCollection
End Interface
