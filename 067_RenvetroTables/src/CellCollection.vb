Imports Renvetro.Data.Styles

''' <summary>
''' The cells of one row, in column order. Like RowCollection it is a BindingList, so AddNew
''' appends a blank cell, and every cell stored passes its style and number-format requests
''' up through this collection's events.
''' </summary>
<CLSCompliant(True)> _
Public Class CellCollection
    Inherits System.ComponentModel.BindingList(Of Cell)
    Implements ICellCollection

    Public Event GetStyle(ByVal sender As Object, ByVal e As GetStyleEventArgs) Implements ICellCollection.GetStyle
    Public Event GetNumberFormat(ByVal sender As Object, ByVal e As GetNumberFormatEventArgs) Implements ICellCollection.GetNumberFormat

    ''' <summary>
    ''' Every insertion path ends here, including AddNew and the XML reader's Add.
    ''' </summary>
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Cell)
        MyBase.InsertItem(index, item)
        AddHandler item.GetStyle, AddressOf NotifyGetStyle
        AddHandler item.GetNumberFormat, AddressOf NotifyGetNumberFormat
    End Sub

    Private Property ICellCollection_Item(ByVal index As Integer) As ICell Implements ICellCollection.Item
        Get
            Return MyBase.Item(index)
        End Get
        Set(ByVal value As ICell)
            MyBase.Item(index) = CType(value, Cell)
        End Set
    End Property

    ''' <summary>
    ''' Appends a blank cell and returns it.
    ''' </summary>
    Public Overloads Function Add() As ICell Implements ICellCollection.Add
        Dim cell As New Cell
        MyBase.Add(cell)
        Return cell
    End Function

    Public Overloads Sub Add(ByVal item As ICell) Implements ICellCollection.Add
        MyBase.Add(CType(item, Cell))
    End Sub

    Private Sub ICellCollection_Remove(ByVal itemPosition As Integer) Implements ICellCollection.Remove
        MyBase.RemoveAt(itemPosition)
    End Sub

    Private Sub ICellCollection_Remove(ByVal cell As ICell) Implements ICellCollection.Remove
        MyBase.Remove(CType(cell, Cell))
    End Sub

    ''' <summary>
    ''' Returns -1 when refCell is not in the collection; cells are matched by reference.
    ''' </summary>
    Public Function GetIndex(ByVal refCell As ICell) As Integer Implements ICellCollection.GetIndex
        Return MyBase.IndexOf(CType(refCell, Cell))
    End Function

    ''' <summary>
    ''' The new cell is blank and takes the number format and style of the cell at index, so a
    ''' column inserted beside another looks like it.
    ''' </summary>
    Public Function InsertBefore(ByVal index As Integer) As ICell Implements ICellCollection.InsertBefore
        Dim newCell As Cell = InitNewCell(Me(index))
        Me.Insert(index, newCell)
        Return newCell
    End Function

    Public Function InsertAfter(ByVal index As Integer) As ICell Implements ICellCollection.InsertAfter
        Dim newCell As Cell = InitNewCell(Me(index))
        Me.Insert(index + 1, newCell)
        Return newCell
    End Function

    ''' <summary>
    ''' A reference cell that is not in the collection makes the new cell be appended.
    ''' </summary>
    Public Function InsertBefore(ByVal refItem As ICell) As ICell Implements ICellCollection.InsertBefore
        Dim index As Integer = GetIndex(refItem)
        If index = -1 Then
            Dim newCell As Cell = InitNewCell(CType(refItem, Cell))
            MyBase.Add(newCell)
            Return newCell
        End If
        Return InsertBefore(index)
    End Function

    Public Function InsertAfter(ByVal refItem As ICell) As ICell Implements ICellCollection.InsertAfter
        Dim index As Integer = GetIndex(refItem)
        If index = -1 Then
            Dim newCell As Cell = InitNewCell(CType(refItem, Cell))
            MyBase.Add(newCell)
            Return newCell
        End If
        Return InsertAfter(index)
    End Function

    Private Function InitNewCell(ByVal refCell As Cell) As Cell
        Dim newCell As New Cell
        newCell.NumberFormatId = refCell.NumberFormatId
        newCell.StyleId = refCell.StyleId
        Return newCell
    End Function

    Private Sub NotifyGetStyle(ByVal sender As Object, ByVal e As GetStyleEventArgs)
        RaiseEvent GetStyle(sender, e)
    End Sub

    Private Sub NotifyGetNumberFormat(ByVal sender As Object, ByVal e As GetNumberFormatEventArgs)
        RaiseEvent GetNumberFormat(sender, e)
    End Sub

End Class
