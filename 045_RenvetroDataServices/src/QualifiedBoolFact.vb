' Builds a fact expression from a boolean setting fact, optionally negated, plus a Qualified that
' evaluates that setting's conditions. Facts, FactId and ExpertModel must be set beforehand, and
' the Qualified receives ExpertModel before its Fact, which reads it.
Imports Renvetro.Fact
Imports Renvetro.Xamlish
Public Class QualifiedBoolFact
    Implements IMarkupExtension
    Public ExpertModel As Renvetro.Expert.ExpertModel
    Public FactId As String
    Public Facts As IGetFact
    Public [Not] As Boolean
    Public Overridable Function ProvideValue() As Object Implements Renvetro.Xamlish.IMarkupExtension.ProvideValue

        Dim expression As New FactExpression
        Dim BoolFact As SettingItemQualify
        Dim qf As Qualified
        BoolFact = Facts.GetFact(FactId)
        BoolFact.AddHandlerForRefresh()
        If [Not] = True Then
            Dim Nf As New NotFact
            Nf.Fact = BoolFact
            expression.Add(Nf)
        Else
            expression.Add(BoolFact)
        End If

        qf = New Qualified
        qf.ExpertModel = ExpertModel
        qf.Fact = BoolFact

        expression.Add(qf)
        Return expression
    End Function
End Class
