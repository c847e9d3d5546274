''' <summary>
''' Changes a PlanSettings DocumentType of "Detailed" to "Complete" and saves that setting. Other
''' values are left as they are.
''' </summary>
Public Class OpenPremier
    Implements IDocumentAction

    Public Sub Run(ByVal DocumentInfo As DocumentEventArgs) Implements IDocumentAction.Run
        Dim documentType As Renvetro.Data.SettingItem = DocumentInfo.Document.ContentModel.Data.SettingGroups("PlanSettings")("DocumentType")
        If DirectCast(documentType.Value, String) = "Detailed" Then
            documentType.Value = "Complete"
            documentType.Save()
        End If
    End Sub
End Class
