' A user control edits a section item's page margins through five text boxes, each bound to one
' property of the item's Margins object. Assigning Item first fills in any missing page setup or
' margins, then rebinds every box. Bound values are shown with two decimals, keystrokes are
' limited to a plain decimal number, and a box left empty gets 0.00 when validated.
Imports System.ComponentModel
Public Class MarginsControl
    Dim _item As SectionItem = Nothing
    Public Property [Item]() As SectionItem
        Get
            Return _item
        End Get
        Set(ByVal Nv As SectionItem)
            ' _item is set only after all bindings are made, so during rebinding the getter
            ' returns Nothing.
            _item = Nothing
            If Nv IsNot Nothing Then
                If Nv.PageSetup Is Nothing Then
                    Nv.PageSetup = New PageSetup
                End If
                If Nv.PageSetup.Margins Is Nothing Then
                    Nv.PageSetup.Margins = New Margins
                    ' Defaults apply only when no Margins exist, so margins the item already has
                    ' are kept.
                    With Nv.PageSetup.Margins
                        .Top = 1.0F
                        .Bottom = 0.5F
                        .Left = 1.0F
                        .Right = 1.0F
                        .ContentIndent = 0.25F
                    End With
                End If
                With uxMarginLeft.DataBindings
                    ' Clearing first stops a second Text binding from being added when Item is
                    ' reassigned, which the bindings collection would reject.
                    .Clear()
                    Dim bLeft As New Binding("Text", Nv.PageSetup.Margins, "Left")
                    AddHandler bLeft.Format, AddressOf NotifyFormatNumber
                    .Add(bLeft)
                End With
                With uxMarginRight.DataBindings
                    .Clear()
                    Dim bRight As New Binding("Text", Nv.PageSetup.Margins, "Right")
                    AddHandler bRight.Format, AddressOf NotifyFormatNumber
                    .Add(bRight)
                End With
                With uxMarginBottom.DataBindings
                    .Clear()
                    Dim bb As New Binding("Text", Nv.PageSetup.Margins, "Bottom")
                    AddHandler bb.Format, AddressOf NotifyFormatNumber
                    .Add(bb)
                End With
                With uxMarginTop.DataBindings
                    .Clear()
                    Dim bt As New Binding("Text", Nv.PageSetup.Margins, "Top")
                    AddHandler bt.Format, AddressOf NotifyFormatNumber
                    .Add(bt)
                End With
                With uxContentIndent.DataBindings
                    .Clear()
                    Dim bCI As New Binding("Text", Nv.PageSetup.Margins, "ContentIndent")
                    AddHandler bCI.Format, AddressOf NotifyFormatNumber
                    .Add(bCI)
                End With
            End If
            _item = Nv
        End Set
    End Property
    Private Sub NotifyFormatNumber(ByVal sender As Object, ByVal e As ConvertEventArgs)
        ' Formats each bound value for display, for example 0.5 shows as "0.50" and 1 as "1.00".
        If e.Value.ToString = "" Then
            e.Value = "0.00"
        Else
            e.Value = Format(e.Value, "0.00")
        End If
    End Sub
    Private Sub NumericKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles uxMarginTop.KeyPress, uxMarginBottom.KeyPress, uxMarginLeft.KeyPress, uxMarginRight.KeyPress, uxContentIndent.KeyPress
        Dim t As TextBox = DirectCast(sender, TextBox)
        ' A dot is let through when the whole text is selected, because typing replaces the old
        ' dot.
        If e.KeyChar = "." AndAlso t.SelectedText = t.Text Then
        Else
            ' Only digits, control keys such as backspace and a first dot are accepted, so "1.25"
            ' blocks a second dot.
            If Not (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar) Or (e.KeyChar = "." And t.Text.IndexOf(".") < 0)) Then
                e.Handled = True
            End If
        End If
    End Sub
    Private Sub uxMarginValidating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles uxMarginTop.Validating, uxMarginBottom.Validating, uxMarginLeft.Validating, uxMarginRight.Validating, uxContentIndent.Validating
        Dim t As TextBox = DirectCast(sender, TextBox)
        ' Validation never cancels and only fills an empty box with zero.
        If t.Text.Length = 0 Then
            t.Text = "0.00"
        End If
    End Sub
End Class
