' Looks up facts by ID in CurrentFacts, which must be set first, registers each found fact for
' refresh, and returns Nothing for unknown IDs.
Imports Renvetro.Fact
Public Class NotifierFacts
    Implements IGetFact
    Public CurrentFacts As Renvetro.Fact.FactGroupCollection
    Public Function GetFact(ByVal ID As String) As ISimpleFact Implements IGetFact.GetFact
        Dim fi As IFact
        fi = Me.CurrentFacts.GetFact(ID)
        If fi Is Nothing Then
            Return Nothing
        Else
            fi.AddHandlerForRefresh()
            Return CType(fi, ISimpleFact)
        End If
    End Function
End Class
