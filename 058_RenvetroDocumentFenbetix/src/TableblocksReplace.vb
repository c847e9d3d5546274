Imports Renvetro.Data.Fenbetix
Imports Renvetro.Data

''' <summary>
''' Simple Tableblocks Replace
''' Updates all of the Tables to find-values and replace-values provided in the constructor.
''' Then saves them.
''' </summary>
Public Class TableblocksReplace
    Implements IDocumentAction

    Public Find As String
    Public Replace As String
    Public SearchFormulas As Boolean
    Public ExactMatch As Boolean

    Sub New()
        MyBase.New()

        SearchFormulas = False
        ' By default formulas are left out of the search and ExactMatch is on. Callers set
        ' Find, Replace and either flag after construction and before Run.
        ExactMatch = True

    End Sub

#Region " Support "

    Public Sub Run(ByVal DocumentInfo As DocumentEventArgs) Implements IDocumentAction.Run
        Dim TableDataItem As TableItem

        For Each TableDataItem In DocumentInfo.Document.ContentModel.Data.DataGroups("Tables")
            TableDataItem.Tableblocks.ReplaceValues(Find, Replace, ExactMatch, SearchFormulas)
            ' Each table is saved as soon as it is updated, so a failure part way through
            ' leaves the earlier tables already changed and saved.
            TableDataItem.Save(False)
        Next

    End Sub

#End Region

End Class
