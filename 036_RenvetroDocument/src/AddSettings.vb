' Adds to PlanSettings one Boolean setting per listed option name: True when the relationship
' group named by the DocumentType setting has a node of that name.
Imports Renvetro.Data

Public Class AddSettings
    Implements IDocumentAction

    Public Sub Run(ByVal DocumentInfo As DocumentEventArgs) Implements IDocumentAction.Run
        Dim settingList As Renvetro.Data.ISettingItemCollection = DocumentInfo.Document.ContentModel.Data.SettingGroups("PlanSettings")
        Dim OptionIdList = "SWOTAnalysis,Valuation,InvestmentOffering,UseOfFunds,Payback,Website".Split(",")

        Dim docType As String
        Dim relationNode As RelationNode
        For Each OptionId In OptionIdList
            docType = DirectCast(CType(settingList("DocumentType"), NameValueItem).Value, String)
            relationNode = DocumentInfo.Document.ContentModel.Data.RelationshipGroups(docType).SelectSingleNode(OptionId)
            ' Is and = share precedence and are evaluated left to right, so this reads
            ' (relationNode Is Nothing) = False.
            settingList.Add(OptionId, relationNode Is Nothing = False)
        Next
    End Sub
End Class
