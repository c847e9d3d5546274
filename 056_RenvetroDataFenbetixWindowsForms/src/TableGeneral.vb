''' <summary>
''' Exposes a table-settings object and binds three checkboxes' Checked state two-way to its
''' ShowHeadings, UseFreezePanes and ShowGridLines properties, rebinding whenever a new object is
''' assigned.
''' </summary>
Public Class TableGeneral
    Private _settings As TableSettingsWrapper

    Public Property Settings() As TableSettingsWrapper
        Get
            Return _settings
        End Get
        Set(ByVal value As TableSettingsWrapper)
            ' While the bindings are rebuilt, the getter returns Nothing. Assigning Nothing leaves
            ' the previous bindings attached.
            _settings = Nothing
            If Not value Is Nothing Then
                ' Existing bindings are cleared first because WinForms rejects a second binding on
                ' the same Checked property.
                uxShowRowAndColumnHeadings.DataBindings.Clear()
                uxShowRowAndColumnHeadings.DataBindings.Add(New Binding("Checked", value, "ShowHeadings"))
                uxLockHeadersAndLabels.DataBindings.Clear()
                uxLockHeadersAndLabels.DataBindings.Add(New Binding("Checked", value, "UseFreezePanes"))
                uxShowGridlines.DataBindings.Clear()
                uxShowGridlines.DataBindings.Add(New Binding("Checked", value, "ShowGridLines"))
            End If
            _settings = value
        End Set
    End Property
End Class
