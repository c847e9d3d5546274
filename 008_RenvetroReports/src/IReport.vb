' SectionReports builds one report for each plan item in the document's "Sections" data group that
' also appears in the current outline. Each report's name and description come from the Title and
' Description templates, with "#Title#" replaced by the section's title. IReports is the
' collection contract that a reports window lists, and IReport is one report that can produce its
' own outline.
Imports Renvetro.Outline
Imports Renvetro.Document
Imports Renvetro.Data

Public Class SectionReports
    Inherits List(Of IReport)
    Implements IReports

    Public Sub Init(ByVal Document As Document.IDocument) Implements IReports.Init
        ' Clearing first lets Init run again on a new document without piling up duplicate
        ' reports.
        Me.Clear()
        For Each PlanItem As PlanItem In Document.ContentModel.Data.DataGroups("Sections")
            ' Sections missing from the current outline are skipped, so they get no report.
            If Document.CurrentOutline.SelectSingleNode(PlanItem.ID, PlanItem.DataGroup.ID) IsNot Nothing Then
                Dim Report As New ItemReport
                Report.ItemId = PlanItem.LongID
                ' With the default template "#Title#" and a section titled "Sales", the name
                ' becomes "Sales" and the description becomes "Contains everything in your Sales
                ' section in your plan outline."
                Report.Name = Title.Replace("#Title#", PlanItem.Title)
                Report.Description = Description.Replace("#Title#", PlanItem.Title)
                Add(Report)
            End If
        Next
    End Sub

    Public Property Name() As String Implements IReports.Name
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Private _Name As String = "Outline Reports"

    ''' <summary>
    ''' Changes to these templates only show up in reports built by a later Init call.
    ''' </summary>
    Public Title As String = "#Title#"
    Public Description As String = "Contains everything in your #Title# section in your plan outline."

End Class

Public Interface IReports
    Inherits IEnumerable(Of IReport)

    Property Name() As String
    Sub Init(ByVal Document As Document.IDocument)

End Interface

Public Interface IReport

    Property Key() As String
    Property Name() As String
    Property Description() As String
    Function GetOutline(ByVal Document As Document.IDocument) As IOutlineNodeCollection
    Property Enabled() As Boolean

End Interface
