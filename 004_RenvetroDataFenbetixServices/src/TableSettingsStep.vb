' Wizard step titled "Table Settings" whose children are rebuilt each time Item is set: one
' untitled SettingStep per fact ID from the item's IsReady, then a Summary step. ItemId resolves
' through ExpertModel.GetFact, so ExpertModel must be assigned first, as the constructors do.
Imports Renvetro.Wizard
Imports Renvetro.Data
Imports Renvetro.Data.Services
Imports Renvetro.Fact
Imports Renvetro.Behaviors
Imports Renvetro.Expert

Public Class TableSettingsStep
    Inherits WizardStep

    Public Sub New()
        Me.Title = "Table Settings"

    End Sub
    Public Sub New(ByVal ItemId As String, ByVal ExpertModel As ExpertModel)
        Me.New()
        Me.ExpertModel = ExpertModel
        Me.ItemId = ItemId
    End Sub
    Public Sub New(ByVal Item As DataItemQualify, ByVal ExpertModel As ExpertModel)
        Me.New()
        Me.ExpertModel = ExpertModel
        Me.Item = Item

    End Sub
    Public ExpertModel As ExpertModel
    Public Property ItemId As String
        Get
            Return _ItemId
        End Get
        Set(ByVal value As String)
            ' _ItemId is not stored here; the Item setter sets it from the resolved item's LongID.
            Item = ExpertModel.GetFact(value)

        End Set
    End Property
    Private _ItemId As String

    Public Overridable Property Item As DataItemQualify
        Get
            Return _Item
        End Get
        Set(ByVal value As Renvetro.Data.DataItemQualify)
            _Item = value
            ' Item must be a DataItem or this cast fails.
            _ItemId = CType(_Item, DataItem).LongID

            Dim SetStepCollection = New WizardSteps
            Dim lookupsteps = New WizardSteps

            For Each ID In _Item.IsReady.GetFactIDs(ExpertModel.ActionServicehandler).Values
                Dim settingstep = New SettingStep
                settingstep.ExpertModel = ExpertModel
                settingstep.Title = ""
                settingstep.SettingId = ID.GetLongID
                SetStepCollection.Add(settingstep)
            Next

            Dim parsedItemId = New Fact.ParseLongID(_ItemId)

            Dim summarystep = New WizardStep
            summarystep.Title = "Summary"
            ' The view name prefixes the parsed ID, e.g. ID "Loan" gives "LoanViews:Summary".
            summarystep.View = parsedItemId.ID & "Views:Summary"
            SetStepCollection.Add(summarystep)
            ' Replaces any previous children rather than adding to them.
            Me.Children = SetStepCollection
        End Set
    End Property
    ''' <summary>Table Settings Backing Field.  Do have a backing field.</summary>
    Private _Item As Renvetro.Data.DataItemQualify


End Class
