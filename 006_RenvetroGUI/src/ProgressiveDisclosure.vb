''' <summary>
''' Combines a ProgressiveDisclosureButton and a link label into one expand/collapse control. A
''' click on the label toggles the button's Expanded value. The button's ExpandedChanged handler
''' then swaps the label text between ExpandedText and CollapsedText and re-raises ExpandedChanged
''' from this control. The expanded state itself is stored only in the button. When AutoSize is on,
''' changes to the label text, the font or the size recompute the size from the measured label text
''' and the button's minimum height.
''' </summary>
Public Class ProgressiveDisclosure
    Public Event ExpandedChanged(ByVal sender As Object, ByVal e As EventArgs)
    Private _expandedText As String = "Hide"
    Private _collapsedText As String = "Show"

    Private _AutoSize As Boolean = False

    Public Property Expanded() As Boolean
        Get
            Return ProgressiveDisclosureButton.Expanded
        End Get
        Set(ByVal value As Boolean)
            ' Passes the value to the button, whose setter raises ExpandedChanged even when the
            ' value is unchanged, so each set refreshes the label text and raises this control's
            ' event.
            ProgressiveDisclosureButton.Expanded = value
        End Set
    End Property

    ''' <summary>
    ''' Changing either text does not update the label directly; the new text shows after the next
    ''' ExpandedChanged from the button.
    ''' </summary>
    Public Property ExpandedText() As String
        Get
            Return _expandedText
        End Get
        Set(ByVal value As String)
            _expandedText = value
        End Set
    End Property

    Public Property CollapsedText() As String
        Get
            Return _collapsedText
        End Get
        Set(ByVal value As String)
            _collapsedText = value
        End Set
    End Property


    Private Sub ProgressiveDisclosureButton_ExpandedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProgressiveDisclosureButton.ExpandedChanged
        If ProgressiveDisclosureButton.Expanded Then
            Label.Text = _expandedText
        Else
            Label.Text = _collapsedText
        End If

        ' Raised after the label text is updated, so handlers that read the label or the size see
        ' the new state.
        RaiseEvent ExpandedChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub Label_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Label.LinkClicked
        ProgressiveDisclosureButton.Expanded = Not ProgressiveDisclosureButton.Expanded
    End Sub

    Private Sub ProgressiveDisclosure_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged
        If _AutoSize Then
            Size = GetPreferredSize(Size)
        End If
    End Sub

    Private Sub ProgressiveDisclosure_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Setting Size raises Resize again, and the inequality check stops that second pass from
        ' assigning again and recursing.
        If _AutoSize AndAlso Size <> GetPreferredSize(Size) Then
            Size = GetPreferredSize(Size)
        End If
    End Sub

    Public Overrides Function GetPreferredSize(ByVal proposedSize As System.Drawing.Size) As System.Drawing.Size
        ' proposedSize is ignored. Example: text measuring 60×13 with a button minimum height of
        ' 17 takes the first branch and returns 79×17, which is a square slot for the button, a
        ' 2-pixel gap and the text.
        Dim textSize As Size = TextRenderer.MeasureText(Label.Text, Label.Font)

        If textSize.Height < Me.ProgressiveDisclosureButton.MinimumSize.Height Then
            Return New Size(Me.ProgressiveDisclosureButton.MinimumSize.Height + 2 + textSize.Width, Me.ProgressiveDisclosureButton.MinimumSize.Height)
        Else
            Return New Size(textSize.Height + 2 + textSize.Width, textSize.Height)
        End If

    End Function

    ''' <summary>
    ''' Turning AutoSize on resizes the control at once; turning it off keeps the current size.
    ''' </summary>
    Public Overrides Property AutoSize() As Boolean
        Get
            Return _AutoSize
        End Get
        Set(ByVal value As Boolean)
            _AutoSize = value

            If _AutoSize Then
                Size = GetPreferredSize(Size)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The label text changes on every toggle, so this keeps the width in step when the two texts
    ''' differ in length.
    ''' </summary>
    Private Sub Label_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label.TextChanged
        If _AutoSize Then
            Size = GetPreferredSize(Size)
        End If
    End Sub
End Class
