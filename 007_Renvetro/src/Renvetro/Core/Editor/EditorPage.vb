Imports Renvetro.Core.Windows.Desktop

Namespace Renvetro.Core.Editor

    ''' <summary>
    ''' The desktop page of one plan item, as the product's Views resource names it by the item's
    ''' long ID: the item's editor, joined to the open plan through its controller. For example
    ''' &lt;View Key="Topics/ExecutiveSummary"&gt;&lt;EditorPage Key="Topics/ExecutiveSummary"&gt;
    ''' with a TextEditorController whose EditorView is a TextEditor.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Class EditorPage
        Inherits UserControl
        Implements IPage, IDataItemConsumer

        Public Key As String
        Private _Controller As EditorController
        Private _HelpTopic As String
        Private _DataItem As Renvetro.Data.IDataItem
        Private WithEvents _Instructions As Renvetro.Core.Windows.Desktop.Fenbetix.InstructionView

        Public Property Controller() As EditorController
            Get
                Return _Controller
            End Get
            Set(ByVal value As EditorController)
                _Controller = value
                Dim View As Control = TryCast(value.EditorView, Control)
                If View IsNot Nothing Then
                    View.Dock = DockStyle.Fill
                    Controls.Add(View)
                    JoinToolStrips(View)
                End If
            End Set
        End Property

        ''' <summary>
        ''' The editor's toolbars, above it, and its context menu, from its part's factories, as the
        ''' notes editor has them: their buttons and items run the controller's commands.
        ''' </summary>
        Private Sub JoinToolStrips(ByVal View As Control)
            Dim Factory As Renvetro.Editor.IToolStripFactory, MenuFactory As Renvetro.Editor.IContextMenuFactory
            If TypeOf _Controller Is Text.TextEditorController Then
                Factory = New Global.ValnoLix.Windows.Forms.ToolStripFactory : MenuFactory = New Global.ValnoLix.Windows.Forms.ContextMenuFactory
            ElseIf TypeOf _Controller Is Tables.TableEditorController Then
                Factory = New Renvetro.Tables.Windows.Forms.ToolStripFactory : MenuFactory = New Renvetro.Tables.Windows.Forms.ContextMenuFactory
            ElseIf TypeOf _Controller Is Charts.ChartEditorController Then
                Factory = New Renvetro.Charts.Windows.Forms.ToolstripFactory : MenuFactory = New Renvetro.Charts.Windows.Forms.ContextMenuFactory
            ElseIf TypeOf _Controller Is TreeCharts.TreeChartEditorController Then
                ' The tree chart editor shows its toolbar itself, above its tree (072 WrappedTreeview).
                Factory = Nothing : MenuFactory = New Renvetro.TreeCharts.Windows.Forms.ContextMenuFactory
            Else
                Return
            End If
            Dim ToolStrips As List(Of ToolStrip) = If(Factory Is Nothing, New List(Of ToolStrip), Factory.GetDefaultToolStrips()), Menus As List(Of ContextMenuStrip) = MenuFactory.GetDefaultContextMenus()
            View.ContextMenuStrip = Menus(0)
            ' Each strip docks at the top in a row of its own, the first uppermost, so none hides
            ' another's buttons.
            For Each Strip As ToolStrip In Enumerable.Reverse(ToolStrips)
                Controls.Add(Strip)
            Next
            _Controller.ToolStripController = New Renvetro.Editor.Windows.Forms.ToolStripController(_Controller.Commands, ToolStrips, Menus)
            AddHandler _Controller.EditorView.SelectionChange, AddressOf _Controller.ToolStripController.NotifySelectionChange
        End Sub

        ''' <summary>
        ''' The instructions and examples shown above the item's editor.
        ''' </summary>
        Public Property Instructions() As Renvetro.Core.Windows.Desktop.Fenbetix.InstructionView
            Get
                Return _Instructions
            End Get
            Set(ByVal value As Renvetro.Core.Windows.Desktop.Fenbetix.InstructionView)
                _Instructions = value
                value.Dock = DockStyle.Top
                Controls.Add(value)
            End Set
        End Property

        ''' <summary>
        ''' A pasted example is added to the end of the topic's text.
        ''' </summary>
        Private Sub Instructions_PasteExample(ByVal sender As Object, ByVal e As Renvetro.Core.Windows.Desktop.Fenbetix.InstructionView.PasteExampleEventArgs) Handles _Instructions.PasteExample
            With CType(_DataItem, Renvetro.Data.Fenbetix.TextItem)
                .Text &= e.ExampleContent
                .Save()
            End With
        End Sub

        ''' <summary>
        ''' The controller gets the open plan, its workbook for tables and charts, and then the
        ''' item, which its editor shows.
        ''' </summary>
        Public Sub BeforeLoad(ByVal Desktop As IWindowsDesktop) Implements IPage.BeforeLoad
            Dim Document As Renvetro.Document.IDocument = Desktop.DocumentContext.CurrentDocument
            Dim Parsed As New Renvetro.Fact.ParseLongID(Key)
            _DataItem = Document.ContentModel.Data.DataGroups(Parsed.GroupID)(Parsed.ID)
            _Controller.ContentModel = Document.ContentModel
            Dim Plan As Renvetro.Document.Fenbetix.PlanDocument = TryCast(Document, Renvetro.Document.Fenbetix.PlanDocument)
            If Plan IsNot Nothing Then
                If TypeOf _Controller Is Tables.TableEditorController Then
                    With CType(_Controller, Tables.TableEditorController)
                        .SpreadsheetModel = Plan.SpreadsheetModel
                        .TableDataManager = Plan.TableDataManager
                    End With
                ElseIf TypeOf _Controller Is Charts.ChartEditorController Then
                    CType(_Controller, Charts.ChartEditorController).SpreadsheetModel = Plan.SpreadsheetModel
                End If
            End If
            _Controller.Item = _DataItem
            ' The item's own instructions, where it has some, replace those the page was given.
            Dim Instructions As String = CType(_DataItem, Renvetro.Data.PlanItem).Instructions
            If _Instructions IsNot Nothing AndAlso Not String.IsNullOrEmpty(Instructions) Then _Instructions.InstructionsContent = New Renvetro.HtmlContent.HtmlContent(Instructions)
        End Sub

        ''' <summary>
        ''' The item's edits are kept when another page is shown.
        ''' </summary>
        Public Sub UnLoad() Implements IPage.UnLoad
            _Controller.Save()
        End Sub

        Public ReadOnly Property Editor() As Renvetro.Editor.IEditorView Implements IPage.Editor
            Get
                Return _Controller.EditorView
            End Get
        End Property

        Public Property DataItem() As Renvetro.Data.IDataItem Implements IDataItemConsumer.DataItem
            Get
                Return _DataItem
            End Get
            Set(ByVal value As Renvetro.Data.IDataItem)
                _DataItem = value
            End Set
        End Property

        Public Property HelpTopic() As String Implements IPage.HelpTopic
            Get
                Return _HelpTopic
            End Get
            Set(ByVal value As String)
                _HelpTopic = value
            End Set
        End Property

        Public ReadOnly Property Pad() As Boolean Implements IPage.Pad
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property MaxTitleWidth() As Integer Implements IPage.MaxTitleWidth
            Get
                Return 0
            End Get
        End Property

    End Class

End Namespace
