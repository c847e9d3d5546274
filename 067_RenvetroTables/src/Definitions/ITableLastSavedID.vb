Namespace Global.Renvetro.Data

    ''' <summary>
    ''' A table definition that records in the workbook the ID it was last saved under, so a
    ''' workbook and plan data saved by another version can be matched up. It names the table
    ''' workbook, so it is declared with the tables rather than in Renvetro.Data's own assembly.
    ''' </summary>
    <CLSCompliant(True)> _
    Public Interface ITableLastSavedID
        Property LastSavedID() As String
        Function ReadLastSavedID(ByVal workbook As Renvetro.Tables.IWorkbook) As String
        Sub SaveLastSavedID(ByVal workbook As Renvetro.Tables.IWorkbook)
    End Interface

End Namespace
