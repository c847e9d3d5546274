Imports Renvetro.Editor
Imports Renvetro.Views

Namespace Renvetro.Data.Sections.Windows.Forms

    ''' <summary>
    ''' The editor view of one section, as SectionEditorController shows it: the section's pages
    ''' (general, fonts, header, footer, margins, tables) in tabs. The pages write into the section
    ''' as they are edited; Save keeps it.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Class SectionEditor
        Inherits UserControl
        Implements IEditorView

        Public Event Navigate As NavigateDelegate Implements IEditorView.Navigate
        Public Event SelectionChange As IEditorView.SelectionChangeEventHandler Implements IEditorView.SelectionChange
        Public Event NotifySave As IEditorView.NotifySaveEventHandler Implements IEditorView.NotifySave
        Public Event NotifyRefresh As IEditorView.NotifyRefreshEventHandler Implements IEditorView.NotifyRefresh
        Public Event PropertyChanged As IEditorView.PropertyChangedEventHandler Implements IEditorView.PropertyChanged
        Public Event IsDirtyChanged As IEditorView.IsDirtyChangedEventHandler Implements IEditorView.IsDirtyChanged
        Public Event AfterEditorInitialized As IEditorView.AfterEditorInitializedEventHandler Implements IEditorView.AfterEditorInitialized

        ''' <summary>
        ''' Only General is declared WithEvents, so only its AfterUXChange sets IsDirty; edits on
        ''' the other pages leave it as it is.
        ''' </summary>
        Private WithEvents General As New GeneralSettingsControl
        Private Fonts As New FontsControl
        ''' <summary>
        ''' The header page and the footer page are one control type, told apart by the
        ''' HeaderOrFooter value given at construction.
        ''' </summary>
        Private Header As New HeadersFootersControl With {.HeaderOrFooter = HeadersFootersControl.HeaderOrFooterEnum.Header}
        Private Footer As New HeadersFootersControl With {.HeaderOrFooter = HeadersFootersControl.HeaderOrFooterEnum.Footer}
        Private Margins As New MarginsControl
        Private Tables As New TablesControl
        Private _item As SectionItem
        Private _commands As New CommandCollection
        Private _isDirty As Boolean

        Public Sub New()
            ' Each page fills a tab of its own, titled with the page's key.
            Dim Tabs As New TabControl With {.Dock = DockStyle.Fill}
            For Each Page As KeyValuePair(Of String, Control) In New Dictionary(Of String, Control) From {
                    {"General", General}, {"Fonts", Fonts}, {"Header", Header}, {"Footer", Footer}, {"Margins", Margins}, {"Tables", Tables}}
                Dim Tab As New TabPage(Page.Key)
                Page.Value.Dock = DockStyle.Fill
                Tab.Controls.Add(Page.Value)
                Tabs.TabPages.Add(Tab)
            Next
            Controls.Add(Tabs)
        End Sub

        Public Property Item() As Renvetro.Data.IDataItem
            Get
                Return _item
            End Get
            Set(ByVal value As Renvetro.Data.IDataItem)
                ' A value that is not a SectionItem leaves _item as Nothing and returns, so the
                ' pages stay bound to whatever section they had.
                _item = TryCast(value, SectionItem)
                If _item Is Nothing Then Return
                ' Every page gets the same SectionItem object, so each page's edits land directly
                ' in that one section.
                General.Item = _item
                Fonts.Item = _item
                Header.Item = _item
                Footer.Item = _item
                Margins.Item = _item
                Tables.Item = _item
                ' A section that has just been loaded starts clean; this raises IsDirtyChanged
                ' only if the editor was dirty before.
                IsDirty = False
            End Set
        End Property

        Private Sub General_AfterUXChange(ByVal sender As Object, ByVal item As SectionItem) Handles General.AfterUXChange
            IsDirty = True
        End Sub

        Public Property IsDirty() As Boolean Implements IEditorView.IsDirty
            Get
                Return _isDirty
            End Get
            Set(ByVal value As Boolean)
                ' IsDirtyChanged is raised only when the value really changes, so setting the same
                ' value again raises nothing.
                If _isDirty = value Then Return
                _isDirty = value
                RaiseEvent IsDirtyChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Commands() As CommandCollection Implements IEditorView.Commands
            Get
                Return _commands
            End Get
            Set(ByVal value As CommandCollection)
                _commands = value
            End Set
        End Property

        ''' <summary>
        ''' The pages have already written into the section; the controller saves it.
        ''' </summary>
        Public Sub Save() Implements IEditorView.Save
            ' Validate lets the focused page finish its pending validation before the save notice
            ' goes out.
            Validate()
            IsDirty = True
            ' Saving itself is left to the handlers of NotifySave.
            RaiseEvent NotifySave(Me, EventArgs.Empty)
        End Sub

        Public Sub NavigationHandler(ByVal Sender As Object, ByVal EventArgs As NavigationEventArgs) Implements IEditorView.NavigationHandler
            ' Navigation requests are passed on to the Navigate listeners unchanged, with their
            ' original sender.
            RaiseEvent Navigate(Sender, EventArgs)
        End Sub

        Private Sub IObserver_Update() Implements IObserver.Update
        End Sub

        Public Sub OnNavigate(ByVal sender As Object, ByVal e As NavigationEventArgs) Implements IObserver.OnNavigate
        End Sub

        Public Sub OnPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements IObserver.OnPropertyChanged
            ' Property changes are forwarded with the original sender, not this editor.
            RaiseEvent PropertyChanged(sender, e)
        End Sub

    End Class

End Namespace
