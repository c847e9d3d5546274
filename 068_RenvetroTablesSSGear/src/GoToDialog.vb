''' <summary>
''' Lists the named ranges a user may go to. GoToReference is the name picked from the list or
''' typed in the box; it is Nothing when the box is left empty.
''' </summary>
Public Class GoToDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sorted makes the list alphabetical whatever order the dictionary keys come in, and
    ''' IntegralHeight False lets the list fill its docked space exactly.
    ''' </summary>
    Private WithEvents _names As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False, .Sorted = True}
    Private WithEvents _reference As New TextBox With {.Dock = DockStyle.Bottom}
    ''' <summary>
    ''' Only the keys are shown; the values are kept and returned by NamedRanges but not read in
    ''' this form.
    ''' </summary>
    Private _namedRanges As Dictionary(Of String, String)

    Public Sub New()
        Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 34}
        buttons.Controls.AddRange(New Control() {cancel, ok})
        Controls.Add(_names)
        Controls.Add(New Label With {.Text = "Go to:", .Dock = DockStyle.Top, .Height = 20})
        Controls.Add(New Label With {.Text = "Reference:", .Dock = DockStyle.Bottom, .Height = 20})
        Controls.Add(_reference)
        Controls.Add(buttons)
        ' Docked controls are laid out by z-order, so these two BringToFront calls decide how the
        ' reference box and the buttons stack along the bottom edge.
        _reference.BringToFront()
        buttons.BringToFront()
        Text = "Go To"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        ClientSize = New Size(300, 320)
        Padding = New Padding(8)
        ' The buttons carry DialogResults, so when the dialog is shown modally, Enter or OK closes
        ' it with OK and Escape or Cancel closes it with Cancel.
        AcceptButton = ok
        CancelButton = cancel
    End Sub

    ''' <summary>
    ''' The keys are listed, sorted.
    ''' </summary>
    Public Property NamedRanges() As Dictionary(Of String, String)
        Get
            Return _namedRanges
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            _namedRanges = value
            ' Clearing first means that setting Nothing leaves an empty list.
            _names.Items.Clear()
            If value IsNot Nothing Then
                For Each key As String In value.Keys
                    _names.Items.Add(key)
                Next
            End If
        End Set
    End Property

    Public ReadOnly Property GoToReference() As String
        Get
            ' Text of only spaces counts as empty; any other text is returned trimmed.
            If _reference.Text.Trim = "" Then Return Nothing
            Return _reference.Text.Trim
        End Get
    End Property

    Private Sub _names_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _names.SelectedIndexChanged
        ' Selecting a name copies it into the box, so GoToReference also covers a picked name;
        ' later typing in the box replaces it.
        If _names.SelectedItem IsNot Nothing Then _reference.Text = CStr(_names.SelectedItem)
    End Sub

    Private Sub _names_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles _names.DoubleClick
        ' Double-clicking blank space with nothing selected does nothing; otherwise the dialog
        ' closes with OK just as the OK button would.
        If _names.SelectedItem IsNot Nothing Then
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub
End Class
