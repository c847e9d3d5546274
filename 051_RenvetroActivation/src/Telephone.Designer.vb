<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Telephone
    Inherits Renvetro.Wizard.WizardStepView

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.LabelPhoneDescription1 = New System.Windows.Forms.Label
        Me.LabelPhoneDescription2 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.TextBoxActivationCode = New System.Windows.Forms.TextBox
        Me.LabelPhone1 = New System.Windows.Forms.Label
        Me.LabelPhone2 = New System.Windows.Forms.Label
        Me.LabelActivationKey = New System.Windows.Forms.Label
        Me.LabelSerialNumber = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(327, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "1. Call the following number to speak with a customer service agent:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(0, 69)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(404, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "2. You will need to provide the customer service agent with the following informa" & _
            "tion:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(0, 138)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(329, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "3. Enter the Confirmation ID provided by the customer service agent:"
        '
        'LabelPhoneDescription1
        '
        Me.LabelPhoneDescription1.AutoSize = True
        Me.LabelPhoneDescription1.Location = New System.Drawing.Point(15, 24)
        Me.LabelPhoneDescription1.Name = "LabelPhoneDescription1"
        Me.LabelPhoneDescription1.Size = New System.Drawing.Size(86, 13)
        Me.LabelPhoneDescription1.TabIndex = 3
        Me.LabelPhoneDescription1.Text = "Toll-free number:"
        '
        'LabelPhoneDescription2
        '
        Me.LabelPhoneDescription2.AutoSize = True
        Me.LabelPhoneDescription2.Location = New System.Drawing.Point(15, 47)
        Me.LabelPhoneDescription2.Name = "LabelPhoneDescription2"
        Me.LabelPhoneDescription2.Size = New System.Drawing.Size(106, 13)
        Me.LabelPhoneDescription2.TabIndex = 4
        Me.LabelPhoneDescription2.Text = "International number:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 116)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(74, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Serial number:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(15, 92)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(71, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Activation ID:"
        '
        'TextBoxActivationCode
        '
        Me.TextBoxActivationCode.Location = New System.Drawing.Point(18, 163)
        Me.TextBoxActivationCode.Name = "TextBoxActivationCode"
        Me.TextBoxActivationCode.Size = New System.Drawing.Size(126, 20)
        Me.TextBoxActivationCode.TabIndex = 7
        '
        'LabelPhone1
        '
        Me.LabelPhone1.AutoSize = True
        Me.LabelPhone1.Location = New System.Drawing.Point(134, 24)
        Me.LabelPhone1.Name = "LabelPhone1"
        Me.LabelPhone1.Size = New System.Drawing.Size(82, 13)
        Me.LabelPhone1.TabIndex = 8
        Me.LabelPhone1.Text = "1-800-555-0100"
        '
        'LabelPhone2
        '
        Me.LabelPhone2.AutoSize = True
        Me.LabelPhone2.Location = New System.Drawing.Point(134, 47)
        Me.LabelPhone2.Name = "LabelPhone2"
        Me.LabelPhone2.Size = New System.Drawing.Size(94, 13)
        Me.LabelPhone2.TabIndex = 9
        Me.LabelPhone2.Text = "011-555-555-0199"
        '
        'LabelActivationKey
        '
        Me.LabelActivationKey.AutoSize = True
        Me.LabelActivationKey.Location = New System.Drawing.Point(134, 92)
        Me.LabelActivationKey.Name = "LabelActivationKey"
        Me.LabelActivationKey.Size = New System.Drawing.Size(0, 13)
        Me.LabelActivationKey.TabIndex = 10
        '
        'LabelSerialNumber
        '
        Me.LabelSerialNumber.AutoSize = True
        Me.LabelSerialNumber.Location = New System.Drawing.Point(134, 116)
        Me.LabelSerialNumber.Name = "LabelSerialNumber"
        Me.LabelSerialNumber.Size = New System.Drawing.Size(0, 13)
        Me.LabelSerialNumber.TabIndex = 11
        '
        'Telephone
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LabelSerialNumber)
        Me.Controls.Add(Me.LabelActivationKey)
        Me.Controls.Add(Me.LabelPhone2)
        Me.Controls.Add(Me.LabelPhone1)
        Me.Controls.Add(Me.TextBoxActivationCode)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.LabelPhoneDescription2)
        Me.Controls.Add(Me.LabelPhoneDescription1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Telephone"
        Me.Size = New System.Drawing.Size(406, 293)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LabelPhoneDescription1 As System.Windows.Forms.Label
    Friend WithEvents LabelPhoneDescription2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBoxActivationCode As System.Windows.Forms.TextBox
    Friend WithEvents LabelPhone1 As System.Windows.Forms.Label
    Friend WithEvents LabelPhone2 As System.Windows.Forms.Label
    Friend WithEvents LabelActivationKey As System.Windows.Forms.Label
    Friend WithEvents LabelSerialNumber As System.Windows.Forms.Label

End Class
