Imports Renvetro.Tables.Definitions

''' <summary>
''' Asks the host for the table definition of a range item; a handler sets Definition, which
''' stays Nothing when no handler knows the ID.
''' </summary>
<CLSCompliant(True)> _
Public Class GetDefinitionEventArgs
    ''' <summary>
    ''' The ID of the range item whose definition is wanted.
    ''' </summary>
    Public RangeItemID As String
    Public Definition As TableDefinition
    Public Sub New(ByVal rangeItemID As String)
        Me.RangeItemID = rangeItemID
    End Sub
End Class
