Imports Renvetro.Fact
Imports Renvetro.Tables
Imports System.ComponentModel

Partial Public Class FormulaFact

    ''' <summary>
    ''' The fact named by ID, whose Value changes are forwarded by Fact_PropertyChanged.
    ''' </summary>
    Private _boundFact As INotifyPropertyChanged

    ''' <summary>
    ''' Binds the fact once ID, Workbook and Facts are all given. When Facts knows the ID and the
    ''' workbook holds its setting range ("ps_" and the ID), Value shows that cell; any other ID
    ''' is evaluated on the workbook as a formula.
    ''' </summary>
    Private Sub Init()
        If _boundFact IsNot Nothing Then
            RemoveHandler _boundFact.PropertyChanged, AddressOf Fact_PropertyChanged
            _boundFact = Nothing
        End If
        _mode = Mode.None
        BoundRangeItem = Nothing
        If _Id Is Nothing OrElse _Workbook Is Nothing OrElse _Facts Is Nothing Then Exit Sub

        Dim fact As ISimpleFact = _Facts.GetFact(_Id)
        If fact Is Nothing Then Exit Sub
        BoundRangeItem = _Workbook.CurrentWorkbook.GetRangeItem("ps_" & New ParseLongID(_Id).ID, True)
        If BoundRangeItem IsNot Nothing Then
            _mode = Mode.WorkbookSetting
        End If
        _boundFact = TryCast(fact, INotifyPropertyChanged)
        If _boundFact IsNot Nothing Then
            AddHandler _boundFact.PropertyChanged, AddressOf Fact_PropertyChanged
        End If
    End Sub

End Class
