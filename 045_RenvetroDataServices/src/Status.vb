' Exposes a plan item's status as a fact whose ID is the item's qualified ID. Assigning Value
' casts it to PlanItemStatus and saves the plan item immediately.
Imports Renvetro.Fact
Imports System.ComponentModel
<DefaultProperty("PlanItem")> _
Public Class Status
    Implements ISimpleFact

    Public PlanItem As PlanItem

    Public Property ID() As String Implements Renvetro.Fact.ISimpleFact.ID
        Get
            Return DirectCast(PlanItem, DataItemQualify).ID
        End Get
        Set(ByVal value As String)
            Throw New ApplicationException("Can't set Id on Status object")
        End Set
    End Property

    Public Property Value() As Object Implements Renvetro.Fact.ISimpleFact.Value
        Get
            Return PlanItem.Status
        End Get
        Set(ByVal value As Object)
            PlanItem.Status = DirectCast(value, PlanItemStatus)
            PlanItem.Save()
        End Set
    End Property
End Class
