' Controls a tree chart editor view for a tree chart item. Setting Item shows the item's model in
' the view, fills in default nodes when the model has none, and applies the default font from the
' 'OrgChartSettings' group. When the view is dirty, Save lets the view's text editor save its
' pending edits and then runs the base save. A 'TreechartOptions' message clears the cached
' settings and reloads the item so the new options apply.
Imports Renvetro.Core.Editor

Namespace Renvetro.Core.Editor.TreeCharts
<CLSCompliant(False)> _
Public Class TreeChartEditorController
    Inherits Renvetro.Core.Editor.EditorController


    Private WithEvents _treeChartItem As Renvetro.Data.Fenbetix.TreeChartItem
    Private _treeChartEditor As Renvetro.TreeCharts.ITreeChartView
    Private _settingsWrapper As Data.Fenbetix.OrgChartSettingsWrapper

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal view As Renvetro.Editor.IEditorView)
        MyBase.New(view)
        ' Assumes the view implements ITreeChartView.
        _treeChartEditor = view
    End Sub

    Public Overrides Property Item() As Data.IDataItem
        Get
            Return MyBase.Item
        End Get
        Set(ByVal value As Data.IDataItem)
            MyBase.Item = value
            ' The value must be a TreeChartItem; reassigning the same item redisplays it.
            _treeChartItem = value
            DisplayTreeChartView(_treeChartItem)
        End Set
    End Property

    Private Sub DisplayTreeChartView(ByVal treeChartItem As Data.Fenbetix.TreeChartItem)
        Try
            Dim model As Renvetro.TreeCharts.TreeChartModel = treeChartItem.Model
            ' A null or empty node collection is replaced on the model itself, so the default
            ' nodes stay with the item.
            If model.Nodes Is Nothing OrElse model.Nodes.Count <= 0 Then
                model.Nodes = treeChartItem.CreateDefaultTreeChartNodeCollection
            End If

            With CType(EditorView, Renvetro.TreeCharts.ITreeChartView)
                ' The font is set only when settings exist; otherwise the chart keeps its current
                ' font.
                If SettingsWrapper IsNot Nothing Then
                    CType(.DisplayTreeChart, Renvetro.TreeCharts.IPublishTreeChart).Font = SettingsWrapper.DefaultFont.Font
                End If

                .Model = treeChartItem.Model
            End With
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub ApplyEditorChangesToChartItemObject()
        Try
            ' Errors from the text editor save are ignored, so the base save in Save still runs.
            If TypeOf (EditorView) Is Renvetro.TreeCharts.ITreeChartView Then
                CType(EditorView, Renvetro.TreeCharts.ITreeChartView).TextEditor.Save()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Overrides Sub Save()
        If _treeChartItem IsNot Nothing Then
            If EditorView.IsDirty Then
                ApplyEditorChangesToChartItemObject()
                MyBase.Save()
            End If
        End If
    End Sub

    Friend Overrides Sub ContentModel_Update(ByVal sender As Object, ByVal e As Data.NotifyObserverEventArgs)
        Try
            Select Case e.Message
                Case "TreechartOptions"
                    SettingsWrapper = Nothing
                    If Item IsNot Nothing Then
                        Item = Item
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Public Property SettingsWrapper() As Data.Fenbetix.OrgChartSettingsWrapper
        Get
            ' Built on first read and cached; it stays Nothing without a model or settings group,
            ' so later reads retry.
            If _settingsWrapper Is Nothing Then
                If ContentModel IsNot Nothing Then
                    If ContentModel.Data.SettingGroups.Contains("OrgChartSettings") Then
                        Dim sic As Data.ISettingItemCollection = ContentModel.Data.SettingGroups.Item("OrgChartSettings")
                        _settingsWrapper = New Data.Fenbetix.OrgChartSettingsWrapper(sic)
                    End If
                End If
            End If

            Return _settingsWrapper
        End Get
        Set(ByVal value As Data.Fenbetix.OrgChartSettingsWrapper)
            _settingsWrapper = value
        End Set
    End Property

End Class
End Namespace
