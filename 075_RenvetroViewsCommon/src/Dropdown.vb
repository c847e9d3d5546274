''' <summary>
''' Wraps a ComboBox of string key/value pairs so that callers select by key while users see the
''' values. Setting List fills the box, widens it to the widest text and reapplies the remembered
''' key, so SelectedItem may be set before List. Selection made through SelectedItem goes through
''' ComboBox1_SilentIndex, which suppresses the event, so PropertyChanged for SelectedItem reports
''' only other index changes. The control's own size follows the ComboBox's size.
''' </summary>
Public Class Dropdown
    Implements System.ComponentModel.INotifyPropertyChanged

    Private _selecteditem As String

    Public Property SelectedItem As String
        Get
            If ComboBox1.SelectedItem Is Nothing Then Return Nothing
            Return DirectCast(ComboBox1.SelectedItem, KeyValuePair(Of String, String)).Key
        End Get
        Set(val As String)
            ' The key is remembered even when no item matches, so a later List assignment can
            ' still select it.
            _selecteditem = val
            Dim Index As Integer = 0
            For Each Item As KeyValuePair(Of String, String) In ComboBox1.Items
                If Item.Key = val Then
                    ' An already selected match is left alone, and a key with no match leaves the
                    ' current selection unchanged.
                    If ComboBox1.SelectedIndex <> Index Then
                        ComboBox1_SilentIndex = Index
                    End If
                    Exit Property
                End If
                Index += 1
            Next
        End Set
    End Property


    Property List As Dictionary(Of String, String)
        Set(value As Dictionary(Of String, String))
            ComboBox1.ValueMember = "Value"
            ComboBox1.DisplayMember = "Value"
            For Each Item As KeyValuePair(Of String, String) In value
                ' Each item's text is padded with three W characters to give it some margin, and
                ' the box only grows to fit here.
                Dim itemwidth As Integer = System.Windows.Forms.TextRenderer.MeasureText(Item.Value & "WWW", Me.Font).Width

                ComboBox1.Items.Add(Item)
                If ComboBox1.Width < itemwidth Then
                    ComboBox1.Width = itemwidth
                End If
            Next
            ' Reapplies a key that was set before the items existed.
            SelectedItem = _selecteditem
        End Set
        Get
            Dim Result As New Dictionary(Of String, String)
            For Each Item As KeyValuePair(Of String, String) In ComboBox1.Items
                Result.Add(Item.Key, Item.Value)
            Next
            Return Result
        End Get
    End Property

    Event PropertyChanged(sender As System.Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Dim _LastSelectedIndex As Integer = -1
    Dim _SuppressPropertyChangeEvent As Boolean

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Comparing with the last index seen stops repeated notifications for the same index. The
        ' index is tracked even while suppressed, so a silent change is not reported later.
        If _LastSelectedIndex <> ComboBox1.SelectedIndex Then
            _LastSelectedIndex = ComboBox1.SelectedIndex
            If _SuppressPropertyChangeEvent = False Then
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("SelectedItem"))
            End If
        End If
    End Sub

    Private Property ComboBox1_SilentIndex As Integer
        Get
            Return ComboBox1.SelectedIndex
        End Get
        Set(value As Integer)
            ' The flag is cleared only after the assignment returns, because SelectedIndexChanged
            ' fires synchronously inside it.
            _SuppressPropertyChangeEvent = True
            ComboBox1.SelectedIndex = value
            _SuppressPropertyChangeEvent = False
        End Set
    End Property

    Overrides Property Font As System.Drawing.Font
        Set(value As System.Drawing.Font)
            MyBase.Font = value
            ComboBox1.Font = value
        End Set
        Get
            Return MyBase.Font
        End Get
    End Property


    Private Sub ComboBox1_SizeChanged(sender As Object, e As EventArgs) Handles ComboBox1.SizeChanged
        ' Keeps the control the size of the ComboBox plus padding, so the widening done by List
        ' grows the whole control.
        Me.Height = ComboBox1.Bottom + Me.Padding.Vertical
        Me.Width = ComboBox1.Right + Me.Padding.Horizontal
    End Sub


End Class
