' Archives the document and rolls it forward once the user confirms. On Yes, it stores an archive
' keyed by the current UTC time and then runs DocumentAction on the document. After that it sends
' the content model a "ChartOptions" update and reports completion. DocumentAction and HelpSystem
' are public fields that must be set before Go. Shutdown is raised whether or not the user agreed.
Imports System.Windows.Forms

Imports Renvetro.Core.Feature
Imports Renvetro.Document

Imports Renvetro.Document.Fenbetix
Imports Renvetro.Data
Imports Renvetro.Core.HelpSystem
Imports Renvetro.GUI
Imports Renvetro.Charts
Imports Renvetro.Charts.CFX

Public Class RollForward
    Implements IFeature

    Public DocumentAction As IDocumentAction
    Public HelpSystem As IHelpSystem

    Public Event Shutdown(ByVal sndr As Object, ByVal e As System.EventArgs) Implements IFeature.Shutdown

    Public Sub Go(ByVal Document As Document.IDocument, ByVal Parent As Object) Implements IFeature.Go
        Dim msg As New Renvetro.GUI.SuperMessageBox
        msg.Text = "Archive and Roll Forward"
        msg.MessageText = "The Archive and Roll Forward feature will archive a copy of your plan and adjust your current plan for a new year of planning. Would you like to proceed?"
        msg.LinkText = "How will this change my plan?"
        ' The outer Finally removes this handler even if the dialog or the roll-forward throws.
        AddHandler msg.LinkClicked, AddressOf Me.MessageboxLink_Click
        Try
            Dim win As System.Windows.Forms.IWin32Window = Nothing
            If TypeOf (Parent) Is System.Windows.Forms.IWin32Window Then
                win = CType(Parent, System.Windows.Forms.IWin32Window)
            End If
            If msg.ShowDialog(win) = System.Windows.Forms.DialogResult.Yes Then
                'Run the module
                Dim ctl As Control = Nothing
                If TypeOf (Parent) Is Control Then
                    ctl = CType(Parent, Control)
                    ctl.Cursor = Cursors.WaitCursor
                End If
                Try
                    Dim myDoc = CType(Document, Renvetro.Document.IArchive)
                    ' The "u" format gives a sortable universal timestamp string.
                    ' OpenArchiveWindow later parses this key back with DateTime.Parse.
                    myDoc.Archive(DateTime.UtcNow.ToString("u"))
                    myDoc = Nothing
                    DocumentAction.Run(New Document.DocumentEventArgs(Document))
                Finally
                    If ctl IsNot Nothing Then
                        ctl.Cursor = Cursors.Default
                    End If
                End Try
                Document.ContentModel.OnUpdate(Me, New NotifyObserverEventArgs("ChartOptions", Nothing))
                MessageBox.Show("Archive and Roll Forward complete - an archive of your plan was created and your plan is ready for a new year of planning.", "Archive and Roll Forward")
            End If
        Finally
            RemoveHandler msg.LinkClicked, AddressOf Me.MessageboxLink_Click
        End Try
        RaiseEvent Shutdown(Me, EventArgs.Empty)
    End Sub

    Private Sub MessageboxLink_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        HelpSystem.ShowTopic("Archive_Roll_Forward", sender)
    End Sub

End Class
