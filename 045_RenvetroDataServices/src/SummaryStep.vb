' Builds a wizard summary step from a summary ID. Init needs SummaryId and ExpertModel set first,
' then creates a Boolean fact that defaults to "1". It binds the step's Enabled to that fact's
' qualification and its TitleValue to the fact's value.
Imports Renvetro.Fact
Imports System.ComponentModel
Imports Renvetro.Expert
Imports Renvetro.Wizard
Imports Renvetro.Xamlish
<DefaultProperty("TitleList")> _
Public Class SummaryStep
    Inherits WizardStep
    Implements IHydratable

    Public SummaryId As String
    Public ExpertModel As Expert.ExpertModel
    Protected Setting As ISimpleFact

    <DefaultProperty("Text")> _
    Public Class SummaryStepTitle
        Public Value As Object
        Public Text As String
    End Class

    Public TitleList As List(Of Object)
    Private _titleValue As Object
    Public Property TitleValue() As Object
        Get
            Return _titleValue
        End Get
        Set(ByVal Value As Object)
            _titleValue = Value
            ' Picks the first title whose value, converted to the type of the new value, equals
            ' it. TitleList must be filled before the value arrives, and with no match Title is
            ' left unchanged.
            If Not TitleList Is Nothing Then
                For Each st As SummaryStepTitle In TitleList
                    If _titleValue.Equals(ConvertToRefType(st.Value, _titleValue)) Then
                        Title = st.Text
                        Exit For
                    End If
                Next
            End If
        End Set
    End Property

    Private Function ConvertToRefType(ByVal Source, ByVal Ref) As Object
        ' Booleans go through CBool because it accepts numeric strings, so a title value "1"
        ' matches True, where Convert.ChangeType would not parse it.
        If TypeOf Ref Is Boolean Then
            Return CBool(Source)
        End If

        Return Convert.ChangeType(Source, Ref.GetType)
    End Function

    Public Sub Init() Implements Renvetro.Xamlish.IHydratable.Init
        Key = SummaryId
        View = "PlanSummaryViews:" + SummaryId + "/Summary"

        Dim summaryFact As New Fact
        summaryFact.FactId = SummaryId
        summaryFact.Facts = ExpertModel.FactGroups
        summaryFact.Type = "System.Boolean"
        summaryFact.DefaultValue = "1"
        Setting = CType(summaryFact.ProvideValue(), ISimpleFact)

        Dim qualify As New Qualified
        qualify.ExpertModel = ExpertModel
        qualify.Fact = Setting

        Dim b As New Binding
        b.NotifyOnTargetUpdated = False
        b.Path = "Value"
        b.Source = qualify
        b.TargetObject = Me
        b.TargetMember = ReflectionHelper.GetMemberInfo(Me, "Enabled")
        b.Bind()

        Dim c As New Binding
        c.NotifyOnTargetUpdated = False
        c.Path = "Value"
        c.Source = Setting
        c.TargetObject = Me
        c.TargetMember = ReflectionHelper.GetMemberInfo(Me, "TitleValue")
        c.Bind()
    End Sub
End Class
