' Shows a forecasting grid for a range item below an HTML header, and saves that range item when
' the view saves. Set RangeItem, Html and the column fields before calling Init. Init caches the
' item and adds a blank column and twelve period columns. It then stacks the HTML view above the
' control.
Imports Renvetro.Xamlish
Imports Renvetro.Forecaster.CFX
Imports Renvetro.Views.Common
Imports Renvetro.HtmlContent

Public Class Forecaster
    Inherits UserControl
    Implements IHydratable, IEditableView
    Public RangeItem As Tables.RangeItem
    Public Html As String
    Public StartColumn As Integer = 3
    Public StartingMonth As Integer = 1
    Public DateSetting As Boolean = True
    Private WithEvents ForecasterControl As New ForecasterControl
    Dim HtmlView As New HtmlView


    Public Sub Init() Implements IHydratable.Init
        RangeItem.AddToCache()

        With ForecasterControl
            .Columns.Add("Column001", "")
            ' Only the month of this date is used, for header text, so StartingMonth must be 1 to
            ' 12; with 4, headers run Apr through Mar.
            Dim currentDate As New Date(2000, StartingMonth, 1)
            For i As Integer = 0 To 11
                If DateSetting Then
                    ' With StartColumn 3, the keys run from Column003 to Column014. When
                    ' DateSetting is off, the headers read M 1 to M 12.
                    .Columns.Add("Column" + IntMeter(StartColumn + i), Format(currentDate, "MMM"))
                    currentDate = currentDate.AddMonths(1) 'Next month
                Else
                    .Columns.Add("Column" + IntMeter(StartColumn + i), "M " & i + 1)
                End If
            Next
            .UseMultipleRows = True
            .RangeItem = RangeItem
        End With

        Dim s As New Stacker
        s.Dock = DockStyle.Fill
        Me.Controls.Add(s)

        HtmlView.Html = Html
        HtmlView.Dock = DockStyle.Top
        s.Controls.Add(HtmlView)


        ForecasterControl.Dock = DockStyle.Fill
        ForecasterControl.DockPadding.Top = 10


        ForecasterControl.MinimumSize = New Size(600, 440)
        s.Controls.Add(ForecasterControl)
        ForecasterControl.Refresh()
    End Sub

    Private Function IntMeter(ByVal i As Integer) As String
        Dim col As String = CStr(i)
        Dim b As String = "000"
        ' Pads on the left to three digits, so 7 gives "007". With four or more digits the length
        ' is negative, and Substring throws.
        Return b.Substring(0, b.Length - col.Length) & col
    End Function

    Public Sub Save() Implements IEditableView.Save
        SaveRangeItem()
    End Sub

    Private Sub SaveRangeItem()
        RangeItem.Save()
    End Sub
    Public Sub NavigationHandler(ByVal Sender As Object, ByVal EventArgs As NavigationEventArgs) Implements IEditableView.NavigationHandler
    End Sub
    Public Event Navigate As NavigateDelegate Implements IEditableView.Navigate
    Public Property [Commands]() As CommandCollection Implements IEditableView.Commands
        Get
            ' Every read returns a new empty collection, and the setter discards whatever is
            ' assigned to it.
            Return New CommandCollection()
        End Get
        Set(ByVal value As CommandCollection)
        End Set
    End Property

End Class
