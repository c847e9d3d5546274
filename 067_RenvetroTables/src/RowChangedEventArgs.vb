''' <summary>
''' Event data that pairs a RowChangedAction with the affected row and a second reference row; the
''' constructor assigns each value through its public property setter, and all three properties stay
''' writable afterwards, so any handler can replace them.
''' </summary>
<CLSCompliant(True)> _
Public Class RowChangedEventArgs
    Inherits EventArgs

#Region " private member variables "
    Private _row As IRow
    Private _referenceRow As IRow
    Private _action As RowChangedAction

#End Region

#Region " constructor "

    ''' <summary>
    ''' No argument is checked, so row or referenceRow may be Nothing and handlers must allow for
    ''' that.
    ''' </summary>
    Public Sub New(action As RowChangedAction, row As IRow, referenceRow As IRow)
        Me.Action = action
        Me.Row = row
        Me.ReferenceRow = referenceRow
    End Sub
#End Region

#Region " public properties "
    Public Property Action As RowChangedAction
        Get
            Return _action
        End Get
        Set(value As RowChangedAction)
            _action = value
        End Set
    End Property

    Public Property Row As IRow
        Get
            Return _row
        End Get
        Set(value As IRow)
            _row = value
        End Set
    End Property

    Public Property ReferenceRow As IRow
        Get
            Return _referenceRow
        End Get
        Set(value As IRow)
            _referenceRow = value
        End Set
    End Property
#End Region


End Class
