' Supplies facts computed from a spreadsheet. EvalWorkbookDataSource answers each GetFact call
' with a new FormulaFact that carries the requested ID and the source's Workbook and Facts.
' FormulaFact resolves its Value against the current workbook on every read. It tries a bound
' range cell in workbook-setting mode, then a named range when the ID begins with "=", and finally
' evaluates the ID as a formula. Each of its three setters calls Init after storing the value.
Imports Renvetro.Fact
Imports Renvetro.Tables
Imports Renvetro.Xamlish
Imports System.ComponentModel

Public Class EvalWorkbookDataSource
    Implements IGetFact

    Public Workbook As ISpreadsheetModel
    Public Facts As IGetFact
    Function GetFact(ByVal ID As String) As Renvetro.Fact.ISimpleFact Implements Renvetro.Fact.IGetFact.GetFact
        ' Nothing is cached: each call builds a fresh fact, and the initializer assigns ID, then
        ' Workbook, then Facts, so Init runs three times in that order.
        Return New FormulaFact With
           {.ID = ID,
            .Workbook = Workbook,
            .Facts = Facts}
    End Function


End Class

<Global.System.ComponentModel.DefaultProperty("ID")>
Partial Public Class FormulaFact
    Implements ISimpleFact, INotifyPropertyChanged

    Private Enum Mode
        None
        WorkbookSetting
    End Enum
    ''' <summary>
    ''' Nothing converts to the enum's zero value, so a new fact starts in Mode.None.
    ''' </summary>
    Dim _mode As Mode = Nothing
    Dim BoundRangeItem As RangeItem
    Property Workbook As ISpreadsheetModel
        Get
            Return _Workbook
        End Get
        Set(ByVal value As ISpreadsheetModel)
            _Workbook = value
            Init()
        End Set
    End Property
    Private _Workbook As ISpreadsheetModel

    Property Facts As IGetFact
        Get
            Return _Facts
        End Get
        Set(ByVal value As IGetFact)
            _Facts = value
            Init()

        End Set
    End Property
    Private _Facts As IGetFact

    Public Property ID As String Implements Renvetro.Fact.ISimpleFact.ID
        Get
            Return _Id
        End Get
        Set(ByVal value As String)
            _Id = value
            Init()
        End Set
    End Property
    Private _Id As String

    Public Property Value As Object Implements Renvetro.Fact.ISimpleFact.Value
        Get

            ' Only row 0, cell 0 of the bound range is read; if both its texts are Nothing, the
            ' lookups below still run.
            If _mode = Mode.WorkbookSetting Then
                Dim cell = BoundRangeItem.Rows(0).Cells(0)

                If cell.FormattedText IsNot Nothing Then
                    Return cell.FormattedText
                End If
                If cell.Text IsNot Nothing Then
                    Return cell.Text
                End If
                cell = Nothing
            End If
            With Workbook.CurrentWorkbook

                If _Id.StartsWith("=") Then

                    ' Replace strips every "=", not just the leading one: "=Rate" looks up "Rate".
                    Dim test = .GetRangeItem(_Id.Replace("=", ""), True)
                    If test IsNot Nothing Then
                        Dim item = test.Rows(0).Cells(0).FormattedText
                        If item IsNot Nothing Then
                            Return item
                        End If
                    End If

                End If
            End With
            Return Workbook.CurrentWorkbook.Evaluate(_Id)
        End Get
        Set(ByVal value As Object)

        End Set
    End Property

    Private Sub Fact_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        If e.PropertyName = "Value" Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Value"))
        End If
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

End Class
