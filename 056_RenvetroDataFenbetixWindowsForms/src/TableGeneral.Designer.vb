<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TableGeneral
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.uxShowRowAndColumnHeadings = New System.Windows.Forms.CheckBox()
        Me.uxLockHeadersAndLabels = New System.Windows.Forms.CheckBox()
        Me.uxShowGridlines = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'uxShowRowAndColumnHeadings
        '
        Me.uxShowRowAndColumnHeadings.AutoSize = True
        Me.uxShowRowAndColumnHeadings.Location = New System.Drawing.Point(0, 0)
        Me.uxShowRowAndColumnHeadings.Name = "uxShowRowAndColumnHeadings"
        Me.uxShowRowAndColumnHeadings.Size = New System.Drawing.Size(264, 21)
        Me.uxShowRowAndColumnHeadings.TabIndex = 0
        Me.uxShowRowAndColumnHeadings.Text = "Show table row and column headings"
        Me.uxShowRowAndColumnHeadings.UseVisualStyleBackColor = True
        '
        'uxLockHeadersAndLabels
        '
        Me.uxLockHeadersAndLabels.AutoSize = True
        Me.uxLockHeadersAndLabels.Location = New System.Drawing.Point(0, 27)
        Me.uxLockHeadersAndLabels.Name = "uxLockHeadersAndLabels"
        Me.uxLockHeadersAndLabels.Size = New System.Drawing.Size(260, 21)
        Me.uxLockHeadersAndLabels.TabIndex = 2
        Me.uxLockHeadersAndLabels.Text = "Lock column headers and row labels"
        Me.uxLockHeadersAndLabels.UseVisualStyleBackColor = True
        '
        'uxShowGridlines
        '
        Me.uxShowGridlines.AutoSize = True
        Me.uxShowGridlines.Location = New System.Drawing.Point(0, 54)
        Me.uxShowGridlines.Name = "uxShowGridlines"
        Me.uxShowGridlines.Size = New System.Drawing.Size(121, 21)
        Me.uxShowGridlines.TabIndex = 3
        Me.uxShowGridlines.Text = "Show gridlines"
        Me.uxShowGridlines.UseVisualStyleBackColor = True
        '
        'TableGeneral
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.uxShowGridlines)
        Me.Controls.Add(Me.uxLockHeadersAndLabels)
        Me.Controls.Add(Me.uxShowRowAndColumnHeadings)
        Me.Name = "TableGeneral"
        Me.Size = New System.Drawing.Size(399, 168)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents uxShowRowAndColumnHeadings As System.Windows.Forms.CheckBox
    Friend WithEvents uxLockHeadersAndLabels As System.Windows.Forms.CheckBox
    Friend WithEvents uxShowGridlines As System.Windows.Forms.CheckBox

End Class
