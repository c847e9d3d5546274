Imports Renvetro.Core

''' <summary>
''' An entry of the File, New drop-down that starts a new document from its template.
''' </summary>
Public Class NewMenuItem
    Inherits ToolStripMenuItem

    Public ReadOnly Template As Template

    Public Sub New(ByVal Template As Template)
        Me.Template = Template
        Me.Text = Template.Name
    End Sub

End Class
