Imports Renvetro.Expert
Imports Renvetro.Wizard
Imports Renvetro.Xamlish
Imports Renvetro.Fact

''' <summary>
''' Makes the steps of a data item's wizard. A step given conditions is enabled only while all of
''' them are True, and follows them as they change.
''' </summary>
Public Class DataItemStepFactory
    Public Shared Function CreateStep(ByVal DataItem As PlanItem, ByVal ExpertModel As ExpertModel, ByVal Condition As ISimpleFact, ByVal Expression As ISimpleFact) As WizardStep
        Dim [Step] As New WizardStep
        Dim Conditions As New FactExpression
        For Each Fact As ISimpleFact In New ISimpleFact() {Condition, Expression}
            If Fact IsNot Nothing Then Conditions.Add(Fact)
        Next
        If Conditions.Count > 0 Then
            Dim b As New Binding
            b.NotifyOnTargetUpdated = False
            b.Path = "Value"
            b.Source = Conditions
            b.TargetObject = [Step]
            b.TargetMember = ReflectionHelper.GetMemberInfo([Step], "Enabled")
            b.Bind()
        End If
        Return [Step]
    End Function
End Class
