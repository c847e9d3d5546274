''' <summary>
''' The rows of IntegraImport's profile: a header naming the plan and industry columns, a
''' sub-header over a group of ratios, and a line comparing one ratio of the plan with the
''' industry's. Each is one row of fixed-width labels, stacked by the profile's flow panel.
''' </summary>
Public Class IntegraImport_Header
    Inherits UserControl

    ''' <summary>
    ''' Same positions and widths as PlannedCell and IndustryCell in IntegraImport_Line, so headings
    ''' sit over their figures; nothing fills the label column from 0 to 200.
    ''' </summary>
    Private ReadOnly PlanLabel As Label = IntegraImport_Line.Cell(200, 90, ContentAlignment.MiddleRight)
    Private ReadOnly IndustryLabel As Label = IntegraImport_Line.Cell(290, 90, ContentAlignment.MiddleRight)

    Public Sub New()
        ' 390 covers the three columns, which end at 290 + 90 = 380, and 20 is the cells' height.
        Size = New Size(390, 20)
        IndustryLabel.Text = "Industry"
        ' A bold copy of the control's font, shared by both headings.
        PlanLabel.Font = New Font(Font, FontStyle.Bold)
        IndustryLabel.Font = PlanLabel.Font
        Controls.AddRange(New Control() {PlanLabel, IndustryLabel})
    End Sub

    ''' <summary>
    ''' The plan column's heading; unlike Industry it has no fixed text and stays blank until set.
    ''' </summary>
    Public Property PlanYear() As String
        Get
            Return PlanLabel.Text
        End Get
        Set(ByVal value As String)
            PlanLabel.Text = value
        End Set
    End Property
End Class

Public Class IntegraImport_SubHeader
    Inherits UserControl

    Private ReadOnly HeaderLabel As Label = IntegraImport_Line.Cell(0, 390, ContentAlignment.MiddleLeft)

    Public Sub New()
        Size = New Size(390, 20)
        HeaderLabel.Font = New Font(Font, FontStyle.Bold)
        Controls.Add(HeaderLabel)
    End Sub

    Public Property HeaderText() As String
        Get
            Return HeaderLabel.Text
        End Get
        Set(ByVal value As String)
            HeaderLabel.Text = value
        End Set
    End Property
End Class

Public Class IntegraImport_Line
    Inherits UserControl

    Private ReadOnly RowLabelCell As Label = Cell(0, 200, ContentAlignment.MiddleLeft)
    Private ReadOnly PlannedCell As Label = Cell(200, 90, ContentAlignment.MiddleRight)
    Private ReadOnly IndustryCell As Label = Cell(290, 90, ContentAlignment.MiddleRight)
    Private ReadOnly DescriptionTip As New ToolTip
    Private _Planned As Decimal
    Private _Industry As Decimal
    Private _IndustryDesciption As String

    Public Sub New()
        Size = New Size(390, 20)
        Controls.AddRange(New Control() {RowLabelCell, PlannedCell, IndustryCell})
        ' Set through the properties so both figure cells show 0.00 from the start instead of
        ' being blank.
        Planned = 0D
        Industry = 0D
    End Sub

    ''' <summary>
    ''' A label fixed at (Left, 0), Width wide and 20 high; with AutoSize off, long text cannot
    ''' widen a cell and push the columns out of line. The header rows use it too.
    ''' </summary>
    Friend Shared Function Cell(ByVal Left As Integer, ByVal Width As Integer, ByVal Align As ContentAlignment) As Label
        Dim Result As New Label
        Result.AutoSize = False
        Result.SetBounds(Left, 0, Width, 20)
        Result.TextAlign = Align
        Return Result
    End Function

    Public Property Rowlabel() As String
        Get
            Return RowLabelCell.Text
        End Get
        Set(ByVal value As String)
            RowLabelCell.Text = value
        End Set
    End Property

    Public Property Planned() As Decimal
        Get
            Return _Planned
        End Get
        Set(ByVal value As Decimal)
            _Planned = value
            ' Two decimals in the current culture: 0.456 shows as 0.46 and 12.5 as 12.50, while
            ' the property keeps the full value.
            PlannedCell.Text = value.ToString("0.00")
        End Set
    End Property

    Public Property Industry() As Decimal
        Get
            Return _Industry
        End Get
        Set(ByVal value As Decimal)
            _Industry = value
            IndustryCell.Text = value.ToString("0.00")
        End Set
    End Property

    ''' <summary>
    ''' What the ratio means, shown as the row's tool tip.
    ''' </summary>
    Public Property IndustryDesciption() As String
        Get
            Return _IndustryDesciption
        End Get
        Set(ByVal value As String)
            _IndustryDesciption = value
            ' The tip hangs on the row label cell only, so hovering the figures shows nothing.
            DescriptionTip.SetToolTip(RowLabelCell, value)
        End Set
    End Property
End Class
