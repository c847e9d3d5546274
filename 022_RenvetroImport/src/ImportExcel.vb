' Imports worksheets from a workbook file as new tables, reusing the ImportDocument wizard and
' import flow with its own texts, loader and choices.
Imports Renvetro.Data.Fenbetix.Excel

Public Class ImportExcel
    Inherits ImportDocument

    ''' <summary>
    ''' Derived field initializers run after the base constructor and before this body, so these
    ''' assignments replace the base defaults with the values declared below.
    ''' </summary>
    Public Sub New()
        MyBase._Description = _Description
        MyBase._Key = _Key
        MyBase._Name = _Name
        MyBase._Filter = _Filter
        MyBase._DefaultExt = _DefaultExt
    End Sub
    Private _Description As String = "Import worksheets from a Microsoft Excel workbook, as new user-defined tables, into your current plan."
    Private _Key As String = "Excel"
    Private _Name As String = "Microsoft Excel"
    Private _Filter As String = "Microsoft Excel (*.xls)|*.xls|All Files (*.*)|*.*"
    Private _DefaultExt As String = ".xls"


    Public Overrides Function OpenFile(ByVal FileName As String) As Boolean
        Dim Model As New Renvetro.Data.Fenbetix.Excel.ExelContentModel

        If Model.OpenDocument(FileName) IsNot Nothing Then
            Model.InitializeOutlines()
            Me.ImportContentModel = Model
            ' The first outline group of the loaded workbook model supplies the outline that is
            ' shown.
            DocSelection.Init(Me.ImportContentModel, Document.DataItemInfo, Me.ImportContentModel.OutlineGroups(0).ID)
            Me.DocSelection.NodeSelector.AllItemsText = "Import all sheets"
            Me.DocSelection.NodeSelector.SelectedItemsText = "Import only selected sheets:"
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Every sheet is offered with AddAsNew as its only choice and none is cancelled, so nothing
    ''' overwrites existing items.
    ''' </summary>
    Public Overrides Sub BeforeAdd(sender As Object, e As Renvetro.Data.OutlineFactoryEventArgs)
        If ImportProfile.ContainsKey(e.LongID) = False Then
            Dim IChoice As New ImportChoice
            IChoice.AllowedChoices.Add(New ImportChoice.AllowedChoice(ImportChoice.ImportChoiceEnum.AddAsNew))
            IChoice.Value = ImportChoice.ImportChoiceEnum.AddAsNew
            ImportProfile.Add(e.LongID, IChoice)
        End If

    End Sub
End Class
