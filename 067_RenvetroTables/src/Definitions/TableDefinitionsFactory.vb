Namespace Definitions

    ''' <summary>
    ''' I imagine there will be need for special loic in the creation of the table definitions based on the type of table we're attempting to instantiate.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class TableDefinitionsFactory

        ''' <summary>
        ''' Loads classic and user-defined definitions from the current workbook and returns them as
        ''' one collection. The classic collection is the one returned, with the user-defined
        ''' definitions added to it.
        ''' </summary>
        Public Overridable Function CreateDefinitions(ByVal spreadsheetModel As Renvetro.Tables.ISpreadsheetModel) As TableDefinitions

            ' The new instances are used only to reach each type's GetTableDefinitions. Loading
            ' the user-defined kind creates the info sheet when it is missing.
            Dim classicTableDefs As TableDefinitions = InitializeTableDefinitionsFromSpreadsheetModel(spreadsheetModel, New ClassicTableDefinition)
            Dim userdefinedTableDefs As TableDefinitions = InitializeUserDefinedTableDefinitionsFromSpreadsheetModel(spreadsheetModel, New ClassicUserDefinedTableDefinition)

            'merge all the definitions back into a big list


            'each are actually independent collections that contain different types of table definitions

            For Each thisDef As TableDefinition In userdefinedTableDefs
                Try
                    ' An Add that throws skips that definition without stopping the merge.
                    classicTableDefs.Add(thisDef)
                Catch ex As Exception
                    'must have already been added
                End Try
            Next

            Return classicTableDefs
        End Function

        ''' <summary>
        ''' Initializes only one kind of table definitions from the Spreadsheet model given
        ''' </summary>
        ''' <param name="spreadsheetModel">The spreadsheet model to use to load the table definitions</param>
        ''' <param name="tableDefinition">This some class that implements TableDefinition (usually declared in the child classes i.e. BusinessTableDefinition)</param>                
        Private Function InitializeTableDefinitionsFromSpreadsheetModel(ByVal spreadsheetModel As Renvetro.Tables.ISpreadsheetModel, _
                                                                                 ByVal tableDefinition As Renvetro.Tables.Definitions.TableDefinition) As Renvetro.Tables.Definitions.TableDefinitions

            ' Throws when there is no model or no current workbook. Both initializers make the
            ' same checks.
            If spreadsheetModel Is Nothing Then

                Throw New System.Exception("SpreadsheetModel is nothing")

            End If

            If spreadsheetModel.CurrentWorkbook Is Nothing Then

                Throw New System.Exception("SpreadsheetModel.CurrentWorkbook is nothing")

            End If


            Return tableDefinition.GetTableDefinitions(spreadsheetModel.CurrentWorkbook)

        End Function

        Private Function InitializeUserDefinedTableDefinitionsFromSpreadsheetModel(ByVal spreadsheetModel As Renvetro.Tables.ISpreadsheetModel, _
                                                                                        ByVal tableDefinition As Renvetro.Tables.Definitions.TableDefinition) As Renvetro.Tables.Definitions.TableDefinitions

            If spreadsheetModel Is Nothing Then

                Throw New System.Exception("SpreadsheetModel is nothing")

            End If

            If spreadsheetModel.CurrentWorkbook Is Nothing Then

                Throw New System.Exception("SpreadsheetModel.CurrentWorkbook is nothing")

            End If


            Return tableDefinition.GetTableDefinitions(spreadsheetModel.CurrentWorkbook)

        End Function


    End Class

End Namespace
