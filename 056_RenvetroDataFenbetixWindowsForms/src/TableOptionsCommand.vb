Imports Renvetro.Tables

''' <summary>
''' Table options: headings, gridlines and frozen panes ("general"), currency symbol ("currency").
''' The workbook follows its settings itself, so it needs no content model.
''' </summary>
Public Class TableOptionsCommand
    Inherits OptionsCommand

    Public SpreadsheetModel As ISpreadsheetModel

    Public Sub New(ByVal id As String, ByVal spreadsheetModel As ISpreadsheetModel, ByVal settings As ISettingItemCollection)
        MyBase.New(id, Nothing, settings)
        Me.SpreadsheetModel = spreadsheetModel
    End Sub

    Protected Overrides ReadOnly Property Title() As String
        Get
            Return "Table Options"
        End Get
    End Property

    Protected Overrides ReadOnly Property UpdateMessage() As String
        Get
            Return "TableOptions"
        End Get
    End Property

    Protected Overrides Function AddPages(ByVal dialog As OptionsDialog) As DataItem
        Dim wrapper As New TableSettingsWrapper(Settings)
        Dim general As New TableGeneral
        general.Settings = wrapper
        dialog.AddPage("general", "General", general)
        Dim currency As New TableCurrencyFormat
        currency.SpreadsheetModel = SpreadsheetModel
        currency.Settings = wrapper
        dialog.AddPage("currency", "Currency", currency)
        Return wrapper
    End Function
End Class
