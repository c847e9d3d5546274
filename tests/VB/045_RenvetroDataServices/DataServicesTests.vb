Imports System.Xml
Imports Renvetro.Data
Imports Renvetro.Data.Services
Imports Renvetro.Expert
Imports Renvetro.Wizard
Imports Xunit

Public Class DataServicesTests

    ' Plan settings as a plan holds them: Payroll and Benefits apply only while the plan has
    ' employees.
    Private Const SettingsXml As String = "<PlanSettings ID=""PlanSettings"">" & _
        "<Setting ID=""HasEmployees""><Value Type=""System.Boolean"">false</Value></Setting>" & _
        "<Setting ID=""Month""><Value Type=""System.Int32"">3</Value></Setting>" & _
        "<Setting ID=""Payroll""><Value Type=""System.String"">Monthly</Value>" & _
        "<Qualifiers><CompareValue FactID=""PlanSettings/HasEmployees"" Value=""1""/></Qualifiers></Setting>" & _
        "<Setting ID=""Benefits""><Value Type=""System.Boolean"">false</Value>" & _
        "<Qualifiers><CompareValue FactID=""PlanSettings/HasEmployees"" Value=""1""/></Qualifiers></Setting>" & _
        "</PlanSettings>"

    Private Shared Function CreateModel() As ExpertModel
        Dim xml As New XmlDocument
        xml.LoadXml(SettingsXml)
        Dim model As New ExpertModel
        model.FactGroups.Add(CType(New DataFactoryXML().GetSettingItemCollection("PlanSettings", "Settings", "Setting", _
            GetType(SettingItemQualify), xml.DocumentElement), Renvetro.Fact.IFactCollection))
        Return model
    End Function

    Private Shared Function GetSetting(ByVal model As ExpertModel, ByVal id As String) As SettingItemQualify
        Dim setting As SettingItemQualify = CType(model.GetFact("PlanSettings/" & id), SettingItemQualify)
        setting.AddHandlerForRefresh()
        Return setting
    End Function

    ' A setting's wizard step is enabled while the setting's qualifiers hold and follows the
    ' facts as they change; the settings step's status follows the settings being validated, and
    ' an action waits for a fact to take a value.
    <Fact>
    Public Sub StepsAndActionsFollowTheFactsAsTheyChange()
        Dim model As ExpertModel = CreateModel()
        Dim payroll As New SettingStep
        payroll.ExpertModel = model
        payroll.SettingId = "Payroll"
        Assert.Equal("PlanSettings/Payroll", payroll.Key)
        Assert.False(payroll.Enabled)

        Dim hasEmployees As SettingItemQualify = GetSetting(model, "HasEmployees")
        Dim hired As Integer = 0
        Dim onHired As New OnFactChanged
        onHired.Fact = hasEmployees
        onHired.Value = True
        onHired.Action = New Renvetro.Events.DelegateEventHandler(Of EventArgs)(Sub(s, e) hired += 1)

        hasEmployees.Value = True
        hasEmployees.Save()
        Assert.True(payroll.Enabled)
        Assert.Equal(1, hired)

        Dim settings As New MultiSettingStep
        settings.ExpertModel = model
        settings.Settings = New List(Of SettingItemQualify) From {payroll.Setting, GetSetting(model, "Benefits")}
        Assert.Equal(TaskStatusEnum.NotStarted, settings.Status)
        payroll.Validate()
        Assert.Equal(TaskStatusEnum.Complete, settings.Status)

        hasEmployees.Value = False
        hasEmployees.Save()
        Assert.False(payroll.Enabled)
        Assert.Equal(1, hired)
    End Sub

    ' Settings whose qualifiers fail are left out of a settings step; with none left it does not
    ' apply, and setting its status marks every setting.
    <Fact>
    Public Sub SettingsStepKeepsOnlyQualifiedSettings()
        Dim model As ExpertModel = CreateModel()
        Dim settings As New MultiSettingStep
        settings.ExpertModel = model
        settings.Settings = New List(Of SettingItemQualify) From {GetSetting(model, "Payroll"), GetSetting(model, "Month")}
        Assert.Equal(1, settings.Settings.Count)
        settings.Status = TaskStatusEnum.Complete
        Assert.True(GetSetting(model, "Month").IsModified)
        settings.Settings = New List(Of SettingItemQualify) From {GetSetting(model, "Payroll")}
        Assert.Equal(TaskStatusEnum.NotApplicable, settings.Status)
    End Sub

    ' Facts combined from other facts change with them: a select case, a negation, an
    ' expression and a month name.
    <Fact>
    Public Sub DerivedFactsFollowTheirFacts()
        Dim model As ExpertModel = CreateModel()
        Dim hasEmployees As SettingItemQualify = GetSetting(model, "HasEmployees")
        Dim month As SettingItemQualify = GetSetting(model, "Month")

        Dim staff As New Renvetro.Data.Services.SelectCase
        staff.Fact = hasEmployees
        staff.Add(New Renvetro.Data.Services.SelectCase.Case With {.Value = "1", .Result = "Staff"})
        staff.Add(New Renvetro.Data.Services.SelectCase.Case With {.Result = "Owner only"})
        Dim both As New FactExpression
        both.Add(New NotFact(hasEmployees))
        both.Add(New QualifiedBoolFact With {.ExpertModel = model, .Facts = model.FactGroups, .FactId = "PlanSettings/Benefits", .Not = True}.ProvideValue())
        Dim monthName As New StartingMonthString With {.Fact = month}
        Dim changes As New List(Of String)
        AddHandler staff.PropertyChanged, Sub(s, e) changes.Add("staff")
        AddHandler both.PropertyChanged, Sub(s, e) changes.Add("both")

        Assert.Equal("Owner only", staff.Value)
        ' Benefits does not apply, so the qualified part is false.
        Assert.Equal(False, both.Value)
        Assert.Equal(Format(New Date(1, 3, 1), "MMMM"), monthName.Value)

        hasEmployees.Value = True
        hasEmployees.Save()
        Assert.Equal("Staff", staff.Value)
        Assert.Equal(New String() {"staff", "both"}, changes.Distinct.ToArray)
        ' With employees Benefits applies, and it is not set, but HasEmployees now is.
        Assert.Equal(False, both.Value)
        both.Comparison = EnumComparison.Comparison_Or
        Assert.Equal(True, both.Value)
    End Sub

    ' A case whose value the fact's type cannot take is no match, and the next case is tried.
    <Fact>
    Public Sub SelectCaseSkipsACaseOfAnotherType()
        Dim quarter As New Renvetro.Data.Services.SelectCase
        quarter.Fact = GetSetting(CreateModel(), "Month")
        quarter.Add(New Renvetro.Data.Services.SelectCase.Case With {.Value = "March", .Result = "Named"})
        quarter.Add(New Renvetro.Data.Services.SelectCase.Case With {.Value = "3", .Result = "Q1"})
        Assert.Equal("Q1", quarter.Value)
    End Sub

End Class
