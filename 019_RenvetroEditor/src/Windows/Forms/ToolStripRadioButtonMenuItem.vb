Namespace Windows.Forms
    ''' <summary>
    ''' A menu item that behaves as a radio button: checking it unchecks the other radio items of
    ''' the same strip, and clicking a checked item leaves it checked. On a tool strip, which has no
    ''' check margin, it draws a radio glyph in the space its text leaves at the left.
    ''' </summary>
    Public Class ToolStripRadioButtonMenuItem
        Inherits System.Windows.Forms.ToolStripMenuItem

        Public Sub New()
            MyBase.New()
            CheckOnClick = True
        End Sub

        Protected Overrides Sub OnCheckedChanged(ByVal e As System.EventArgs)
            MyBase.OnCheckedChanged(e)
            If Checked AndAlso Not Parent Is Nothing Then
                For Each item As System.Windows.Forms.ToolStripItem In Parent.Items
                    Dim radio As ToolStripRadioButtonMenuItem = TryCast(item, ToolStripRadioButtonMenuItem)
                    If Not radio Is Nothing AndAlso Not radio Is Me AndAlso radio.Checked Then
                        radio.Checked = False
                    End If
                Next
            End If
        End Sub

        Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
            ' The base toggles Checked, so a checked item skips that step and only raises Click.
            If Checked Then
                CheckOnClick = False
                MyBase.OnClick(e)
                CheckOnClick = True
            Else
                MyBase.OnClick(e)
            End If
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(e)
            If IsOnDropDown Then Return
            Dim state As System.Windows.Forms.VisualStyles.RadioButtonState
            If Not Enabled Then
                state = If(Checked, System.Windows.Forms.VisualStyles.RadioButtonState.CheckedDisabled, System.Windows.Forms.VisualStyles.RadioButtonState.UncheckedDisabled)
            Else
                state = If(Checked, System.Windows.Forms.VisualStyles.RadioButtonState.CheckedNormal, System.Windows.Forms.VisualStyles.RadioButtonState.UncheckedNormal)
            End If
            Dim glyph As Size = System.Windows.Forms.RadioButtonRenderer.GetGlyphSize(e.Graphics, state)
            Dim location As New Point(ContentRectangle.Left + 2, (Height - glyph.Height) \ 2)
            System.Windows.Forms.RadioButtonRenderer.DrawRadioButton(e.Graphics, location, state)
        End Sub
    End Class
End Namespace
