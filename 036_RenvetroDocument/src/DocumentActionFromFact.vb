''' <summary>
''' Runs whatever document action a fact currently holds and first hands it the document if it
''' consumes one. A fact whose value is Nothing is skipped, because TypeOf Nothing is False and the
''' null check guards the run.
''' </summary>
<System.ComponentModel.DefaultProperty("Fact")> _
Public Class DocumentActionFromFact
    Implements Renvetro.Document.IDocumentAction

    Public Fact As Renvetro.Fact.ISimpleFact

    Public Sub Run(ByVal DocumentInfo As Renvetro.Document.DocumentEventArgs) Implements Renvetro.Document.IDocumentAction.Run
        Dim d As IDocumentAction = CType(Fact.Value, Renvetro.Document.IDocumentAction)
        If TypeOf d Is IDocumentConsumer Then CType(d, IDocumentConsumer).Document = DocumentInfo.Document
        If d Is Nothing = False Then
            d.Run(DocumentInfo)
        End If
    End Sub
End Class
