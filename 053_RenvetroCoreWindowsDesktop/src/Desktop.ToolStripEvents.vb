' Handles toolbar, menu and document events for the Desktop form. Tool clicks and leaf menu clicks
' are logged to the application's CdiLogger. Submenu handlers are wired one level at a time as
' each drop-down opens and are unwired when it closes. After a document opens, the saved
' navigation position is restored or the wizard advances. Progress percentages become start,
' refresh and finish calls, and the InProgress flag pairs each start with one finish.
Imports Renvetro.Core.Compatibility
Imports Renvetro.Core.Compatibility.Validation
Imports Renvetro.Outline
Imports Renvetro.Data
Imports Renvetro.Views

Partial Public Class Desktop
    Inherits System.Windows.Forms.Form
    Implements IWindowsDesktop, IView, Wizard.IWizardNavigator

    Public Property SetupDocumentWhenVisible As Boolean Implements IDesktop.SetupDocumentWhenVisible
    Private WithEvents _DocumentContext As Document.DocumentContext
    Private WithEvents WizardController As Wizard.WizardController

    ''' <summary>
    ''' Long id of the outline's current parent node, or DefaultSection when the outline reports no
    ''' parent.
    ''' </summary>
    Public ReadOnly Property CurrentSection As String
        Get
            Dim node As Data.IOutlineNode = DocumentOutline.GetCurrentParent()

            If node IsNot Nothing Then
                Return node.LongID
            End If

            Return DefaultSection
        End Get
    End Property

    ''' <summary>
    ''' Only Normal and Maximized update WasMaximized, so minimizing keeps the previous value; for
    ''' example, a form maximized and then minimized still reads True.
    ''' </summary>
    Private Sub Desktop_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        Select Case Me.WindowState
            Case FormWindowState.Normal
                WasMaximized = False
            Case FormWindowState.Maximized
                WasMaximized = True
        End Select
    End Sub

#Region "Cdi logging"

    Private Sub ToolStrip_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles ToolStrip.ItemClicked
        Application.CdiLogger.AddEntry("ToolClick", e.ClickedItem.Name)
    End Sub

    ''' <summary>
    ''' Handlers are attached only to the direct child submenus of the item being opened. Each of
    ''' those children wires its own children when it opens, so deep menus are hooked on demand
    ''' rather than all at once.
    ''' </summary>
    Private Sub ToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs)
        Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

        For Each subitem As ToolStripItem In item.DropDownItems
            If TypeOf subitem Is ToolStripMenuItem Then
                With CType(subitem, ToolStripMenuItem)
                    AddHandler .DropDownOpening, AddressOf ToolStripMenuItem_DropDownOpening
                    AddHandler .DropDownClosed, AddressOf ToolStripMenuItem_DropDownClosed
                    AddHandler .DropDownItemClicked, AddressOf ToolStripMenuItem_DropDownItemClicked
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' Detaches exactly the handlers the opening handler attached. Without this, each reopening
    ''' would add them again, and a single click would log several entries.
    ''' </summary>
    Private Sub ToolStripMenuItem_DropDownClosed(ByVal sender As Object, ByVal e As EventArgs)
        Dim item = CType(sender, ToolStripMenuItem)

        For Each subitem As ToolStripItem In item.DropDownItems
            If TypeOf subitem Is ToolStripMenuItem Then
                With CType(subitem, ToolStripMenuItem)
                    RemoveHandler .DropDownItemClicked, AddressOf ToolStripMenuItem_DropDownItemClicked
                    RemoveHandler .DropDownOpening, AddressOf ToolStripMenuItem_DropDownOpening
                    RemoveHandler .DropDownClosed, AddressOf ToolStripMenuItem_DropDownClosed
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only leaf items, which have no drop-down items of their own, are logged, so opening a
    ''' submenu is not recorded as a menu click.
    ''' </summary>
    Private Sub ToolStripMenuItem_DropDownItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        If TypeOf e.ClickedItem Is ToolStripMenuItem Then
            With CType(e.ClickedItem, ToolStripMenuItem)
                If .DropDownItems.Count = 0 Then
                    Application.CdiLogger.AddEntry("MenuClick", e.ClickedItem.Name)
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Top-level menu items lose their handlers when removed from the MenuStrip, mirroring
    ''' ItemAdded below.
    ''' </summary>
    Private Sub MenuStrip1_ItemRemoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemEventArgs) Handles MenuStrip.ItemRemoved
        If TypeOf e.Item Is ToolStripMenuItem Then
            With CType(e.Item, ToolStripMenuItem)
                RemoveHandler .DropDownItemClicked, AddressOf ToolStripMenuItem_DropDownItemClicked
                RemoveHandler .DropDownOpening, AddressOf ToolStripMenuItem_DropDownOpening
                RemoveHandler .DropDownClosed, AddressOf ToolStripMenuItem_DropDownClosed
            End With
        End If
    End Sub

    ''' <summary>
    ''' Top-level items added to the MenuStrip are the roots from which the on-demand wiring in
    ''' DropDownOpening starts.
    ''' </summary>
    Private Sub ItemAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemEventArgs) Handles MenuStrip.ItemAdded
        If TypeOf e.Item Is ToolStripMenuItem Then
            With CType(e.Item, ToolStripMenuItem)
                AddHandler .DropDownItemClicked, AddressOf ToolStripMenuItem_DropDownItemClicked
                AddHandler .DropDownOpening, AddressOf ToolStripMenuItem_DropDownOpening
                AddHandler .DropDownClosed, AddressOf ToolStripMenuItem_DropDownClosed
            End With
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Uses the document outline when it has a selected item, and otherwise falls back to the
    ''' outline of all items.
    ''' </summary>
    Private Function GetBestOutline() As OutlineBase
        If DocumentOutline.IsItemSelected Then
            Return DocumentOutline
        Else
            Return AllItems.Everything
        End If
    End Function

    ''' <summary>
    ''' When the document's PlanInfo settings hold CurrentId, navigation resumes at that id, with
    ''' CurrentTitle as its text. CurrentTitle is read without its own check, so the two settings
    ''' are expected to be stored together. Without a saved id, the wizard moves to its next step
    ''' instead.
    ''' </summary>
    Private Sub _DocumentContext_AfterOpen(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _DocumentContext.AfterOpen
        If _DocumentContext.CurrentDocument.ContentModel.Data.SettingGroups("PlanInfo").Contains("CurrentId") Then
            Dim id As String = DirectCast(DirectCast(_DocumentContext.CurrentDocument.ContentModel.Data.SettingGroups("PlanInfo")("CurrentId"), NameValueItem).Value, String)
            Dim text As String = DirectCast(DirectCast(_DocumentContext.CurrentDocument.ContentModel.Data.SettingGroups("PlanInfo")("CurrentTitle"), NameValueItem).Value, String)

            RaiseEvent Navigate(Nothing, New NavigationEventArgs(id, Nothing, text))
        Else
            WizardController.GoNext()
        End If
    End Sub

    ''' <summary>
    ''' Gives both buttons the wider of the two widths and turns AutoSize off so that fixed width
    ''' sticks. For example, with Next at 80 and Back at 60, Back becomes 80. When the widths are
    ''' equal, Next takes Back's width.
    ''' </summary>
    Private Sub NavigationToolStrip_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationToolStrip.FontChanged
        If NextToolStripButton.Width > BackToolStripButton.Width Then
            BackToolStripButton.AutoSize = False
            BackToolStripButton.Width = NextToolStripButton.Width
        Else
            NextToolStripButton.AutoSize = False
            NextToolStripButton.Width = BackToolStripButton.Width
        End If
    End Sub

    ''' <summary>
    ''' The first report below 100 only starts progress, and later ones refresh it with their
    ''' percentage. A report of 100 or more finishes progress only if it was started. For example, 0
    ''' starts, 40 refreshes with 40 and 100 finishes, while a lone 100 does nothing.
    ''' </summary>
    Private Sub _DocumentContext_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles _DocumentContext.ProgressChanged
        If e.ProgressPercentage >= 100 Then
            If InProgress Then
                Application.FinishProgress()
                InProgress = False
            End If
        Else
            If Not InProgress Then
                Application.StartProgress()
                InProgress = True
            Else
                Application.RefreshProgress(e.ProgressPercentage)
            End If
        End If
    End Sub
End Class
