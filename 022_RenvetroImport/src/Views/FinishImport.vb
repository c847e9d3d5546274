Namespace Global.Renvetro.Wizard.Views

    ''' <summary>
    ''' Last step of an import: moving on from it (Finish) runs the import through Advancing.
    ''' </summary>
    Public Class FinishImport
        Inherits WizardStepView

        Public Sub New()
            Title = "Ready to Import"
            Controls.Add(New Label With {.Text = "Click Finish to import into your current plan.", .Dock = DockStyle.Top})
        End Sub
    End Class

End Namespace
