' Lets the user choose or type a currency symbol for table settings and apply it to the current
' workbook. The Settings setter rebuilds the symbol list, makes sure the incoming symbol is in it,
' selects it, and only then stores the settings. From then on, both the selection handler and the
' text handler copy the combo box value into Settings. Button1 sends the combo box text to
' SpreadsheetModel's current workbook, so SpreadsheetModel must be assigned before the click.
Imports Renvetro.Tables

Public Class TableCurrencyFormat
#Region " Variables "

    Private _settings As TableSettingsWrapper
    Private _spreadsheetModel As ISpreadsheetModel

#End Region

#Region " Properties "

    Public Property Settings() As TableSettingsWrapper
        Get
            Return _settings
        End Get
        Set(ByVal aSetting As TableSettingsWrapper)
            ' Clearing the field first means the selection and text handlers, which fire while the
            ' list is rebuilt and selected, see Nothing and do not write into the previous
            ' settings object.
            _settings = Nothing
            '
            Dim aCultureInfo As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
            '
            uxCurrencySymbol.Items.Clear()
            '
            uxCurrencySymbol.Items.Add("$") ' United States of America/East Timor (UNICODE 0024)
            uxCurrencySymbol.Items.Add("€") ' Euro unicode 20AC
            uxCurrencySymbol.Items.Add("£") ' United Kingdom pound unicode 00A3
            uxCurrencySymbol.Items.Add("¥") ' Japan Yen yuan unicode 00A5
            uxCurrencySymbol.Items.Add("$A") ' Australia/New Zealand (Alternate Text dollar symbol)  UNICODE 0024 + 'A
            uxCurrencySymbol.Items.Add("HK$") ' Hong Kong (Alternate Text dollar symbol)  UNICODE 0024 + 'HK
            uxCurrencySymbol.Items.Add("NZ$") ' New Zealand (Alternate Text dollar symbol)  UNICODE 0024 + 'NZ
            uxCurrencySymbol.Items.Add("R") 'Afrikaans symbol (Alternate Text ZAR currency)

            If Not (aSetting Is Nothing) Then
                ' A symbol outside the fixed list, such as "CHF", is appended so the selection
                ' below has a matching entry.
                If Not uxCurrencySymbol.Items.Contains(aSetting.CurrencySymbol) Then
                    uxCurrencySymbol.Items.Add(aSetting.CurrencySymbol)
                End If
                '
                uxCurrencySymbol.SelectedItem = aSetting.CurrencySymbol
            End If
            '
            _settings = aSetting
        End Set
    End Property

#End Region

#Region " Event Handlers "

    Private Sub uxCurrencySymbol_SelectedIndexChanged( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
    Handles uxCurrencySymbol.SelectedIndexChanged
        '
        If Not (Settings Is Nothing) Then
            Settings.CurrencySymbol = CStr(uxCurrencySymbol.SelectedItem)
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' This reads Text rather than Settings, so a typed symbol is applied even when no settings
        ' object is attached.
        SpreadsheetModel.CurrentWorkbook.ApplyCurrencyFormat(uxCurrencySymbol.Text)
    End Sub

    Public Property SpreadsheetModel() As ISpreadsheetModel
        Get
            Return _spreadsheetModel
        End Get
        Set(ByVal value As ISpreadsheetModel)
            _spreadsheetModel = value
        End Set
    End Property

    Private Sub uxCurrencySymbol_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles uxCurrencySymbol.TextChanged
        '
        If Not (Settings Is Nothing) Then
            ' Typed symbols that are not in the list still reach the settings.
            Settings.CurrencySymbol = uxCurrencySymbol.Text
        End If
    End Sub

#End Region

End Class
