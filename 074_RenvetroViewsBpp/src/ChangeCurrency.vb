' Keeps a currency combo box and the spreadsheet's workbook in step. Code sets the list and the
' choice through the two properties, which each call Init to update the combo box. A pick made by
' the user flows the other way: it stores the value, raises PropertyChanged and applies the
' currency format to the workbook.
Imports System.ComponentModel

Public Class ChangeCurrency
    Implements INotifyPropertyChanged
    Public CurrentSpreadSheet As Tables.ISpreadsheetModel
    Private _currency As String
    Public Property Currency() As String
        Get
            Return _currency
        End Get
        Set(ByVal value As String)
            _currency = value
            Init()
        End Set
    End Property
    Private _currencies As String()
    Public Property Currencies() As String()
        Get
            Return _currencies
        End Get
        Set(ByVal value As String())
            _currencies = value
            ComboBox1.Items.Clear()
            For Each _currency As String In _currencies
                ComboBox1.Items.Add(_currency)
            Next
            Init()
        End Set
    End Property
    ''' <summary>
    ''' Marks selections made by code, so the change handler ignores them and doesn't echo them as
    ''' user picks that reformat the workbook.
    ''' </summary>
    Private SuppressEvents As Boolean
    Public Sub Init()
        Try
            SuppressEvents = True
            If String.IsNullOrEmpty(_currency) Then
                ' With no currency set, the first item is picked, so the list must already hold at
                ' least one item.
                ComboBox1.SelectedIndex = 0
            Else
                ComboBox1.Text = _currency
            End If
        Finally
            SuppressEvents = False
        End Try
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If Not SuppressEvents Then
            Dim selectedCurrency As String = ComboBox1.Text
            _currency = selectedCurrency
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Currency"))
            ' CurrentSpreadSheet has to be assigned before the user can change the selection.
            CurrentSpreadSheet.CurrentWorkbook.ApplyCurrencyFormat(selectedCurrency)
        End If
    End Sub
    Public Event PropertyChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
End Class
