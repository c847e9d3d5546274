''' <summary>
''' Heading above the wizard page: the shown step's title and, with ShowProgress, its place among
''' the pages ("Step 2 of 5"). It follows the selection only and never raises ShowItem.
''' </summary>
Public Class StepTitle
    Inherits UserControl
    Implements IWizardOutline

    Public Event ShowItem(ByVal sender As Object, ByVal e As WizardOutlineShowItemEventArgs) Implements IWizardOutline.ShowItem

    Private TitleLabel As New Label
    Private ProgressLabel As New Label

    Public Sub New()
        TitleLabel.Dock = DockStyle.Fill
        TitleLabel.AutoEllipsis = True
        TitleLabel.TextAlign = ContentAlignment.MiddleLeft
        ProgressLabel.Dock = DockStyle.Right
        ProgressLabel.Width = 150
        ProgressLabel.TextAlign = ContentAlignment.MiddleRight
        Controls.Add(TitleLabel)
        Controls.Add(ProgressLabel)
    End Sub

    Public Property ShowProgress() As Boolean = True

    <System.ComponentModel.Browsable(False)>
    Public Property OutlineItems() As IWizardSteps Implements IWizardOutline.OutlineItems

    Public Sub Clear() Implements IWizardOutline.Clear
        UnSelectItem()
    End Sub

    Public Sub SelectItem(ByVal Item As IWizardStep) Implements IWizardOutline.SelectItem
        If Item Is Nothing Then
            UnSelectItem()
        Else
            TitleLabel.Text = Item.Title
            ProgressLabel.Text = If(ShowProgress, GetProgress(Item), "")
        End If
    End Sub

    Public Sub UnSelectItem() Implements IWizardOutline.UnSelectItem
        TitleLabel.Text = ""
        ProgressLabel.Text = ""
    End Sub

    ''' <summary>
    ''' Counts the pages as Next reaches them: navigable steps that have a view. Empty when the
    ''' step is not among them.
    ''' </summary>
    Private Function GetProgress(ByVal Item As IWizardStep) As String
        If OutlineItems Is Nothing Then Return ""
        Dim Position As Integer = 0
        Dim Count As Integer = 0
        Try
            Dim [Step] As IWizardStep = OutlineItems.GetNextStep(Nothing, True)
            Do While [Step] IsNot Nothing
                If [Step].View IsNot Nothing Then
                    Count += 1
                    If [Step] Is Item Then Position = Count
                End If
                [Step] = OutlineItems.GetNextStep([Step], True)
            Loop
        Catch ex As StepNotFoundException
            Return ""
        End Try
        If Position = 0 Then Return ""
        Return String.Format("Step {0} of {1}", Position, Count)
    End Function

End Class
