Imports Renvetro.Tables.Definitions

Partial Public Class TableDataManager

  ''' <summary>
  ''' A user-added table that the workbook has no definition for yet (one added in the outline or
  ''' imported) gets a user-defined table definition and its worksheet, and the definitions are read
  ''' again so the lookup that follows finds it. Other tables are left alone.
  ''' </summary>
  Public Sub CheckForUserDefinedTable(ByVal table As TableItem)
    If table Is Nothing OrElse Not table.IsUserAdded Then
      Exit Sub
    End If
    If Me.TableDefinitions.Contains(table.ID) Then
      Exit Sub
    End If

    Dim tableDef As New ClassicUserDefinedTableDefinition
    tableDef.ID = table.ID
    tableDef.Title = table.Title
    ' Not yet saved: an empty last saved ID (the info sheet takes no Nothing), so the blocks load.
    tableDef.LastSavedID = ""
    tableDef.SaveTableDefinition(Me._workbook)

    Me.InitializeNewTableDefinitions()
  End Sub

End Class
