Imports System.Collections.ObjectModel
Imports System.Globalization
Imports Renvetro.Data

''' <summary>
''' The columns of a table. Built on the table's rows and with SynchronizeColumnsAndRowCells set,
''' inserting or removing a column inserts or removes the cell at the same index in every row;
''' otherwise the rows are left alone.
''' </summary>
<CLSCompliant(True)> _
<System.Xml.Serialization.XmlRoot("Columns")> _
Public Class ColumnCollection
    Inherits Collection(Of Column)
    Implements IColumnCollection

    Private _rows As RowCollection
    Private _synchronizeColumnsAndRowCells As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal rows As RowCollection)
        _rows = rows
    End Sub

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property SynchronizeColumnsAndRowCells() As Boolean
        Get
            Return _synchronizeColumnsAndRowCells
        End Get
        Set(ByVal value As Boolean)
            _synchronizeColumnsAndRowCells = value
        End Set
    End Property

    Private ReadOnly Property Synchronizing() As Boolean
        Get
            Return _synchronizeColumnsAndRowCells AndAlso _rows IsNot Nothing
        End Get
    End Property

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Column)
        MyBase.InsertItem(index, item)
        If Synchronizing Then
            For Each thisRow As Row In _rows
                If index <= thisRow.Cells.Count Then
                    thisRow.Cells.Insert(index, New Cell)
                End If
            Next
        End If
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        MyBase.RemoveItem(index)
        If Synchronizing Then
            For Each thisRow As Row In _rows
                If index < thisRow.Cells.Count Then
                    thisRow.Cells.RemoveAt(index)
                End If
            Next
        End If
    End Sub

    Private Property IColumnCollection_Item(ByVal index As Integer) As IColumn Implements IColumnCollection.Item
        Get
            Return MyBase.Item(index)
        End Get
        Set(ByVal value As IColumn)
            MyBase.Item(index) = CType(value, Column)
        End Set
    End Property

    ''' <summary>
    ''' Appends a column of no width and returns it.
    ''' </summary>
    Public Overloads Function Add() As IColumn Implements IColumnCollection.Add
        Dim column As New Column
        MyBase.Add(column)
        Return column
    End Function

    Public Overloads Sub Add(ByVal item As IColumn) Implements IColumnCollection.Add
        MyBase.Add(CType(item, Column))
    End Sub

    Private Sub IColumnCollection_Remove(ByVal itemPosition As Integer) Implements IColumnCollection.Remove
        MyBase.RemoveAt(itemPosition)
    End Sub

    Private Sub IColumnCollection_Remove(ByVal column As IColumn) Implements IColumnCollection.Remove
        MyBase.Remove(CType(column, Column))
    End Sub

    Public Function GetIndex(ByVal refColumn As IColumn) As Integer Implements IColumnCollection.GetIndex
        Return MyBase.IndexOf(CType(refColumn, Column))
    End Function

    ''' <summary>
    ''' The new column takes the width and hidden state of the column at index.
    ''' </summary>
    Public Function InsertBefore(ByVal index As Integer) As IColumn Implements IColumnCollection.InsertBefore
        Dim newColumn As Column = InitNewColumn(Me(index))
        Me.Insert(index, newColumn)
        Return newColumn
    End Function

    Public Function InsertAfter(ByVal index As Integer) As IColumn Implements IColumnCollection.InsertAfter
        Dim newColumn As Column = InitNewColumn(Me(index))
        Me.Insert(index + 1, newColumn)
        Return newColumn
    End Function

    Private Function InitNewColumn(ByVal refColumn As Column) As Column
        Dim newColumn As New Column
        newColumn.Width = refColumn.Width
        newColumn.WidthInChars = refColumn.WidthInChars
        newColumn.IsHidden = refColumn.IsHidden
        Return newColumn
    End Function

    ''' <summary>
    ''' Each column's share of the total width in whole percent, as invariant text ("25"). Hidden
    ''' columns count with their width. With no width at all every share is "0".
    ''' </summary>
    Public Function GetWidthPercents() As Collection(Of String) Implements IColumnCollection.GetWidthPercents
        Dim total As Double = 0
        For Each thisColumn As Column In Me
            total += thisColumn.Width
        Next
        Dim percents As New Collection(Of String)
        For Each thisColumn As Column In Me
            Dim percent As Double = 0
            If total > 0 Then
                percent = Math.Round(thisColumn.Width * 100 / total)
            End If
            percents.Add(percent.ToString(CultureInfo.InvariantCulture))
        Next
        Return percents
    End Function

    ''' <summary>
    ''' A row with one cell per column holding its label.
    ''' </summary>
    Public Function GetColumnLabels() As IRow Implements IColumnCollection.GetColumnLabels
        Dim labels As New Row
        For Each thisColumn As Column In Me
            CType(labels.Cells.Add(), Cell).Text = thisColumn.ColumnLabel
        Next
        Return labels
    End Function

    Public Function Serialize() As String Implements IColumnCollection.Serialize
        Dim serializer As New XMLSerializerHelper(Of ColumnCollection)(Me)
        Return serializer.Serialize
    End Function

    ''' <summary>
    ''' Replaces the columns with those read; the rows and the synchronize flag stay as they are.
    ''' </summary>
    Public Sub Deserialize(ByVal serializedData As String) Implements IColumnCollection.Deserialize
        Dim serializer As New XMLSerializerHelper(Of ColumnCollection)
        serializer.Deserialize(serializedData)
        Dim synchronize As Boolean = _synchronizeColumnsAndRowCells
        _synchronizeColumnsAndRowCells = False
        Me.Clear()
        For Each thisColumn As Column In serializer.TargetObject
            MyBase.Add(thisColumn)
        Next
        _synchronizeColumnsAndRowCells = synchronize
    End Sub

End Class
