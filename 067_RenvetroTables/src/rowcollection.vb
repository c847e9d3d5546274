' A bindable list of Row objects behind the IRowCollection interface, used for adding, inserting,
' removing, selecting and serializing table rows. Every row that enters the list passes through
' InsertItem, which forwards the row's GetStyle and GetNumberFormat requests as the collection's
' own events, so a listener subscribes once on the collection. The insert and remove helpers place
' a row by index or by reference row and then raise RowChanged with the action, the affected row
' and a neighbouring row. Exceptions thrown by RowChanged handlers are swallowed, so the list
' change stands either way. Removal is refused while Count is not above MinimumRowCount.
Imports Renvetro.Data
<CLSCompliant(True)> _
<System.Xml.Serialization.XmlRoot("Rows")> _
Public Class RowCollection
    Inherits System.ComponentModel.BindingList(Of Row)
    Implements IRowCollection

    Public Event RowChanged(ByVal sender As Object, ByVal e As RowChangedEventArgs) Implements IRowCollection.RowChanged
    Public Event GetStyle(ByVal sender As Object, ByVal e As Renvetro.Data.Styles.GetStyleEventArgs) Implements IRowCollection.GetStyle
    Public Event GetNumberFormat(ByVal sender As Object, ByVal e As Renvetro.Data.Styles.GetNumberFormatEventArgs) Implements IRowCollection.GetNumberFormat
    Public Event ClearCellsWithFormulasEvent(ByVal sender As Object) Implements IRowCollection.ClearCellsWithFormulasEvent

    ''' <summary>
    ''' By default rows may be inserted and removed, and at least one row must remain.
    ''' </summary>
    Private _isReadOnly As Boolean = False, _allowInsertRows As Boolean = True, _allowRemoveRows As Boolean = True
    Private _minimumRowCount As Integer = 1

    ''' <summary>
    ''' BindingList routes Add and Insert through this override, so rows added by any helper below
    ''' get their style and number-format requests forwarded.
    ''' </summary>
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Row)
        MyBase.InsertItem(index, item)
        AddHandler item.GetStyle, AddressOf NotifyGetStyle
        AddHandler item.GetNumberFormat, AddressOf NotifyGetNumberFormat
    End Sub

    ''' <summary>
    ''' Appends an empty Row and reports the row that was last before it as the neighbour. After the
    ''' add, Count - 2 is that predecessor: with 3 rows now, Me(1) is reported. With only the new
    ''' row, the neighbour is Nothing.
    ''' </summary>
    Public Overloads Function Add() As Renvetro.Tables.IRow Implements IRowCollection.Add
        Dim row As New Row
        MyBase.Add(row)
        ' Handler failures are ignored so the caller still gets the new row, which is already in
        ' the list.
        Try
            If Me.Count > 1 Then
                RaiseEvent RowChanged(Me, New RowChangedEventArgs(RowChangedAction.Add, row, Me(Me.Count - 2)))
            Else
                RaiseEvent RowChanged(Me, New RowChangedEventArgs(RowChangedAction.Add, row, Nothing))
            End If
        Catch
        End Try
        Return row
    End Function

    Public Property AllowInsertRows() As Boolean Implements IRowCollection.AllowInsertRows
        Get
            Return Me._allowInsertRows
        End Get
        Set(ByVal value As Boolean)
            Me._allowInsertRows = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a template row from refRow with the same cell count. If the first reference cell
    ''' holds a string, the first new cell gets an "Inserted Row" label. Other cells get the formula
    ''' marker when the reference cell has a formula, and Integer 0 or Nothing depending on the
    ''' reference value. For example, ("Sales", 12.5 with formula, Nothing) becomes ("Inserted Row",
    ''' 0 with marker, Nothing). Formatting is then copied by ApplyFormat.
    ''' </summary>
    Private Function InitNewRow(ByVal refRow As Row) As Row
        Dim newRow As New Row
        Dim newCell As Cell
        For k As Integer = 1 To refRow.Cells.Count
            newCell = newRow.Cells.Add
            ' And evaluates both sides, so Cells(0) is read on every pass; a row with zero cells
            ' never enters the loop.
            If k = 1 And TypeOf refRow.Cells(0).Value Is String Then
                newCell.Value = "Inserted Row"
            Else
                If refRow.Cells(k - 1).Formula IsNot Nothing Then newCell.Formula = "<PreserveFormula/>"
                If refRow.Cells(k - 1).Value Is Nothing Then
                    newCell.Value = Nothing
                Else
                    newCell.Value = 0I
                End If
            End If
        Next
        newRow.ApplyFormat(refRow)
        Return newRow
    End Function

    Public Function InsertAfter(ByVal rowIndex As Integer) As IRow Implements IRowCollection.InsertAfter
        ' An out-of-range rowIndex throws here before the list changes.
        Dim newRow As Renvetro.Tables.Row = InitNewRow(Me(rowIndex))
        Me.Insert(rowIndex + 1, newRow)
        Try
            ' Inserting after leaves the reference row at rowIndex, so Me(rowIndex) is still the
            ' neighbour.
            RaiseEvent RowChanged(Me, New RowChangedEventArgs(RowChangedAction.InsertAfter, newRow, Me(rowIndex)))
        Catch
        End Try
        Return newRow
    End Function

    Public Function InsertBefore(ByVal rowIndex As Integer) As IRow Implements IRowCollection.InsertBefore
        Dim newRow As Renvetro.Tables.Row = InitNewRow(Me(rowIndex))
        Me.Insert(rowIndex, newRow)
        Try
            ' The insert shifts the reference row down by one, so it now sits at rowIndex + 1.
            RaiseEvent RowChanged(Me, New RowChangedEventArgs(RowChangedAction.InsertBefore, newRow, Me(rowIndex + 1)))
        Catch
        End Try
        Return newRow
    End Function

    Private Property IRowCollection_Item(ByVal index As Integer) As IRow Implements IRowCollection.Item
        Get
            Return MyBase.Item(index)
        End Get
        Set(ByVal value As Renvetro.Tables.IRow)
            ' The cast means only Row instances can be stored through the interface.
            MyBase.Item(index) = CType(value, Row)
        End Set
    End Property

    ''' <summary>
    ''' The row is read before removal so it can still be reported afterwards. With the default
    ''' minimum of 1 and a single row, ConstraintException is thrown and the row stays.
    ''' </summary>
    Private Sub IRowCollection_Remove(ByVal rowPosition As Integer) Implements IRowCollection.Remove
        Dim row As IRow = Me(rowPosition)
        If Me.Count > Me.MinimumRowCount Then
            Me.Remove(CType(row, Row))
        Else
            Throw New System.Data.ConstraintException
        End If
        Try
            RaiseEvent RowChanged(Me, New RowChangedEventArgs(RowChangedAction.Remove, row, Nothing))
        Catch
        End Try
    End Sub

    Public Function InsertAfter(ByVal refRow As Renvetro.Tables.IRow) As Renvetro.Tables.IRow Implements IRowCollection.InsertAfter
        ' The template comes from refRow before its position is looked up, so refRow must be a
        ' Row.
        Dim newRow As Renvetro.Tables.Row = InitNewRow(CType(refRow, Row))
        Dim index As Integer = 0
        index = GetIndex(refRow)
        ' A reference row that is missing (-1) or last is handled by appending. With 4 rows, a
        ' reference at index 3 appends, and one at index 1 inserts at 2.
        If index = -1 Or index >= Me.Count - 1 Then
            MyBase.Add(newRow)
        Else
            Me.Insert(index + 1, newRow)
        End If

        Try
            RaiseEvent RowChanged(Me, New RowChangedEventArgs(RowChangedAction.InsertAfter, newRow, refRow))
        Catch
        End Try
        Return newRow
    End Function

    Public Function InsertBefore(ByVal refRow As Renvetro.Tables.IRow) As Renvetro.Tables.IRow Implements IRowCollection.InsertBefore
        Dim newRow As Renvetro.Tables.Row = InitNewRow(CType(refRow, Row))
        Dim index As Integer = 0
        index = GetIndex(refRow)
        ' A reference row that is not in the list makes the new row go to the end, not the start.
        If index = -1 Then
            MyBase.Add(newRow)
        Else
            Me.Insert(index, newRow)
        End If

        Try
            RaiseEvent RowChanged(Me, New RowChangedEventArgs(RowChangedAction.InsertBefore, newRow, refRow))
        Catch
        End Try
        Return newRow
    End Function

    Private Sub IRowCollection_Remove(ByVal row As Renvetro.Tables.IRow) Implements IRowCollection.Remove
        If Me.Count > Me.MinimumRowCount Then
            Me.Remove(CType(row, Row))
        Else
            Throw New ConstraintException
        End If
        Try
            RaiseEvent RowChanged(Me, New RowChangedEventArgs(RowChangedAction.Remove, row, Nothing))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Linear scan by object identity (Is), not value equality; returns -1 when refRow is absent.
    ''' </summary>
    Public Function GetIndex(ByVal refRow As Renvetro.Tables.IRow) As Integer Implements IRowCollection.GetIndex
        Dim index As Integer = 0
        For Each row As Renvetro.Tables.Row In Me
            If row Is refRow Then Return index
            index += 1
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Unlike the parameterless Add, this overload raises no RowChanged; the row is still wired
    ''' through InsertItem.
    ''' </summary>
    Public Overloads Sub Add(ByVal item As Renvetro.Tables.IRow) Implements IRowCollection.Add
        MyBase.Add(CType(item, Row))
    End Sub

    Public Sub Deserialize(ByVal serializedData As String) Implements IRowCollection.Deserialize
        ' The helper is bound to this instance, so deserialized data is applied to this
        ' collection.
        With New Data.XMLSerializerHelper(Of RowCollection)(Me)
            .Deserialize(serializedData)
        End With
    End Sub

    Public Function Serialize() As String Implements IRowCollection.Serialize
        With New Data.XMLSerializerHelper(Of RowCollection)(Me)
            Return .Serialize
        End With
    End Function

    ''' <summary>
    ''' Fills a new collection with the same Row instances, not new rows. That collection also
    ''' forwards those rows' style requests, and insert and remove are switched off on it. Any
    ''' invalid row number makes the result Nothing; an empty array gives an empty collection.
    ''' </summary>
    Public Function GetSelectedRows(ByVal rowNumbers() As Integer) As Renvetro.Tables.IRowCollection Implements IRowCollection.GetSelectedRows
        Dim selectedRows As New Renvetro.Tables.RowCollection
        Try
            For Each rowN As Integer In rowNumbers
                selectedRows.Add(Me(rowN))
            Next
            selectedRows.AllowInsertRows = False
            selectedRows.AllowRemoveRows = False
            Return selectedRows
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function GetSelectedRows(ByVal rowNumbers() As Integer, ByVal selectedRows As Renvetro.Tables.IRowCollection) As Renvetro.Tables.IRowCollection Implements IRowCollection.GetSelectedRows
        If selectedRows Is Nothing Then Return Me.GetSelectedRows(rowNumbers)
        ' The supplied collection is cleared first; if a row number later fails, it is left partly
        ' filled and Nothing is returned.
        selectedRows.Clear()
        Try
            For Each rowN As Integer In rowNumbers
                selectedRows.Add(Me(rowN))
            Next
            selectedRows.AllowInsertRows = False
            selectedRows.AllowRemoveRows = False
            Return selectedRows
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Property AllowRemoveRows() As Boolean Implements IRowCollection.AllowRemoveRows
        Get
            Return Me._allowRemoveRows
        End Get
        Set(ByVal value As Boolean)
            Me._allowRemoveRows = value
        End Set
    End Property

    ''' <summary>
    ''' Not validated: a value of 0 lets the last row be removed, since Count &gt; 0 still holds.
    ''' </summary>
    Public Property MinimumRowCount() As Integer Implements IRowCollection.MinimumRowCount
        Get
            Return Me._minimumRowCount
        End Get
        Set(ByVal value As Integer)
            Me._minimumRowCount = value
        End Set
    End Property

    ''' <summary>
    ''' Places a row the caller already built, so no template is made; the reference row stays at
    ''' index.
    ''' </summary>
    Public Sub InsertAfter(ByVal newRow As Renvetro.Tables.IRow, ByVal index As Integer) Implements IRowCollection.InsertAfter
        Me.Insert(index + 1, CType(newRow, Row))
        Try
            RaiseEvent RowChanged(Me, New RowChangedEventArgs(RowChangedAction.InsertAfter, newRow, Me(index)))
        Catch
        End Try
    End Sub

    Public Sub InsertAfter(ByVal newRow As Renvetro.Tables.IRow, ByVal refRow As Renvetro.Tables.IRow) Implements IRowCollection.InsertAfter
        Dim index As Integer = 0
        index = GetIndex(refRow)
        ' Same fallback as the template-building overload: append when refRow is missing or last.
        If index = -1 Or index >= Me.Count - 1 Then
            MyBase.Add(CType(newRow, Row))
        Else
            Me.Insert(index + 1, CType(newRow, Row))
        End If
        Try
            RaiseEvent RowChanged(Me, New RowChangedEventArgs(RowChangedAction.InsertAfter, newRow, refRow))
        Catch
        End Try
    End Sub

    Public Sub InsertBefore(ByVal newRow As Renvetro.Tables.IRow, ByVal index As Integer) Implements IRowCollection.InsertBefore
        Me.Insert(index, CType(newRow, Row))
        Try
            ' After inserting at index, the previous occupant has moved to index + 1.
            RaiseEvent RowChanged(Me, New RowChangedEventArgs(RowChangedAction.InsertBefore, newRow, Me(index + 1)))
        Catch
        End Try
    End Sub

    Public Sub InsertBefore(ByVal newRow As Renvetro.Tables.IRow, ByVal refRow As Renvetro.Tables.IRow) Implements IRowCollection.InsertBefore
        Dim index As Integer = 0
        index = GetIndex(refRow)
        If index = -1 Then
            MyBase.Add(CType(newRow, Row))
        Else
            Me.Insert(index, CType(newRow, Row))
        End If
        Try
            RaiseEvent RowChanged(Me, New RowChangedEventArgs(RowChangedAction.InsertBefore, newRow, refRow))
        Catch
        End Try
    End Sub

    Private Sub NotifyGetStyle(ByVal sender As Object, ByVal e As Renvetro.Data.Styles.GetStyleEventArgs)
        ' The original sender, the row, is passed on so handlers know which row asked.
        RaiseEvent GetStyle(sender, e)
    End Sub

    Private Sub NotifyGetNumberFormat(ByVal sender As Object, ByVal e As Renvetro.Data.Styles.GetNumberFormatEventArgs)
        RaiseEvent GetNumberFormat(sender, e)
    End Sub

    Public Sub ClearCellsWithFormulas() Implements IRowCollection.ClearCellsWithFormulas
        ' The collection clears nothing itself; subscribers handle the clearing.
        RaiseEvent ClearCellsWithFormulasEvent(Me)
    End Sub

    Private Sub IRowCollection_Clear() Implements IRowCollection.Clear
        MyBase.Clear()
    End Sub
End Class
