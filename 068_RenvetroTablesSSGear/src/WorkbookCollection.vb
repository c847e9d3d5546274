' Presents the workbooks of a SpreadsheetGear workbook set as a collection of Renvetro workbooks.
' A new Workbook wrapper is created every time one is read by index, by name or through
' enumeration. Count comes straight from the underlying collection, and Clear closes the
' underlying workbooks. Add, Remove and CopyTo throw NotSupportedException. The nested enumerator
' walks positions 0 to Count minus 1.
Imports Renvetro.Tables

Public Class WorkbookCollection
    Implements Renvetro.Tables.IWorkbookCollection

    ''' <summary>
    ''' This is the only store; no wrappers are cached, so two reads of the same workbook give
    ''' different wrapper objects.
    ''' </summary>
    Private _internalWorkbooks As SpreadsheetGear.IWorkbooks

    Public Sub New(ByVal workbooks As SpreadsheetGear.IWorkbooks)
        _internalWorkbooks = workbooks
    End Sub

    Public Sub Add(ByVal item As Renvetro.Tables.IWorkbook) Implements System.Collections.Generic.ICollection(Of Renvetro.Tables.IWorkbook).Add
        Throw New NotSupportedException()
    End Sub

    Public Sub Clear() Implements System.Collections.Generic.ICollection(Of Renvetro.Tables.IWorkbook).Clear
        ' Closes the workbooks through the SpreadsheetGear collection rather than removing entries
        ' one by one.
        _internalWorkbooks.Close()
    End Sub

    Public Function Contains(ByVal item As Renvetro.Tables.IWorkbook) As Boolean Implements System.Collections.Generic.ICollection(Of Renvetro.Tables.IWorkbook).Contains

    End Function

    Public Sub CopyTo(ByVal array() As Renvetro.Tables.IWorkbook, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of Renvetro.Tables.IWorkbook).CopyTo
        Throw New NotSupportedException()
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of Renvetro.Tables.IWorkbook).Count
        Get
            Return _internalWorkbooks.Count
        End Get
    End Property

    Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of Renvetro.Tables.IWorkbook).IsReadOnly
        Get
            Return False
        End Get
    End Property

    Public Function Remove(ByVal item As Renvetro.Tables.IWorkbook) As Boolean Implements System.Collections.Generic.ICollection(Of Renvetro.Tables.IWorkbook).Remove
        Throw New NotSupportedException()
    End Function

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of Renvetro.Tables.IWorkbook) Implements System.Collections.Generic.IEnumerable(Of Renvetro.Tables.IWorkbook).GetEnumerator
        Return New WorkbookCollectionEnumerator(_internalWorkbooks)
    End Function

    Private Function IEnumerable_GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return New WorkbookCollectionEnumerator(_internalWorkbooks)
    End Function

    Default Public ReadOnly Property Item(ByVal index As Integer) As Renvetro.Tables.IWorkbook Implements Renvetro.Tables.IWorkbookCollection.Item
        Get
            Try
                ' Any exception during lookup or wrapping, such as an index out of range, returns
                ' Nothing instead of throwing.
                Return New Workbook(_internalWorkbooks(index))
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal key As String) As Renvetro.Tables.IWorkbook Implements Renvetro.Tables.IWorkbookCollection.Item
        Get
            Try
                ' Any exception while looking up or wrapping by name likewise returns Nothing.
                Return New Workbook(_internalWorkbooks(key))
            Catch ex As Exception
                Return Nothing
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Indexes the underlying collection directly and reads Count again on each MoveNext, so
    ''' changes to the collection during enumeration move the end point.
    ''' </summary>
    Private Class WorkbookCollectionEnumerator
        Implements System.Collections.Generic.IEnumerator(Of Renvetro.Tables.IWorkbook)
        ''' <summary>
        ''' -1 means before the first item; Current is meaningful only after MoveNext has returned
        ''' True.
        ''' </summary>
        Private cursor As Integer = -1
        Private _internalWorkbooks As SpreadsheetGear.IWorkbooks

        Public Sub New(ByRef workbooks As SpreadsheetGear.IWorkbooks)
            _internalWorkbooks = workbooks
        End Sub

        ReadOnly Property Current() As Renvetro.Tables.IWorkbook Implements System.Collections.Generic.IEnumerator(Of Renvetro.Tables.IWorkbook).Current
            Get
                ' Example: with 2 workbooks, MoveNext moves cursor to 0 and then 1, and returns
                ' False on the third call. Each read of Current builds a new wrapper.
                Return New Workbook(_internalWorkbooks(cursor))
            End Get
        End Property

        Private ReadOnly Property IEnumerator_Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                ' The non-generic Current returns the same Workbook wrapper as the generic Current.
                Return Current
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.Generic.IEnumerator(Of Renvetro.Tables.IWorkbook).MoveNext
            If cursor < _internalWorkbooks.Count - 1 Then
                cursor += 1
                Return True
            End If
            Return False
        End Function

        Public Sub Reset() Implements System.Collections.Generic.IEnumerator(Of Renvetro.Tables.IWorkbook).Reset
            ' Puts cursor back before the first item, so the next MoveNext lands on index 0.
            cursor = -1
        End Sub

#Region "IDisposable Support"
        ''' <summary>
        ''' Dispose has nothing to release; this flag only records that it ran.
        ''' </summary>
        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' This code added to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#End Region

    End Class

End Class
