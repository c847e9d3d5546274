''' <summary>
''' Asks what part of the copied cells to paste: all, formulas, values or formats.
''' </summary>
Public Class PasteSpecialDialog
    Inherits System.Windows.Forms.Form

    Private _choices As RadioButton()

    Public Sub New()
        Dim group As New GroupBox With {.Text = "Paste", .Dock = DockStyle.Fill}
        Dim list As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown}
        ' The array order must match PasteSpecialTypeEnum, because the property below uses
        ' positions in this array as enum values; each ampersand marks the access key.
        _choices = New RadioButton() {
            New RadioButton With {.Text = "&All", .Checked = True, .AutoSize = True},
            New RadioButton With {.Text = "&Formulas", .AutoSize = True},
            New RadioButton With {.Text = "&Values", .AutoSize = True},
            New RadioButton With {.Text = "Forma&ts", .AutoSize = True}}
        ' Radio buttons that share one container uncheck each other, so checking one choice clears
        ' the others.
        list.Controls.AddRange(_choices)
        group.Controls.Add(list)
        Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 34}
        buttons.Controls.AddRange(New Control() {cancel, ok})
        Controls.Add(group)
        Controls.Add(buttons)
        Text = "Paste Special"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        ClientSize = New Size(240, 190)
        Padding = New Padding(8)
        AcceptButton = ok
        CancelButton = cancel
    End Sub

    ''' <summary>
    ''' The choices follow the order of PasteSpecialTypeEnum.
    ''' </summary>
    Public Property PasteSpecialType() As PasteSpecialTypeEnum
        Get
            ' The position of the checked button becomes the enum value: with Values checked,
            ' FindIndex gives 2, which is cast to PasteSpecialTypeEnum.
            Return CType(Array.FindIndex(_choices, Function(r) r.Checked), PasteSpecialTypeEnum)
        End Get
        Set(ByVal value As PasteSpecialTypeEnum)
            ' The enum value is used directly as an array index, so the fourth value checks
            ' Formats, and its siblings are unchecked automatically.
            _choices(value).Checked = True
        End Set
    End Property
End Class
