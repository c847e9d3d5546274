''' <summary>
''' Offers to send the user to a web page about opening a file of another edition, with edition and
''' plan details as query parameters. When given load arguments, Run stores the document and adds
''' itself to the delayed instructions instead of calling Go. Otherwise it calls Go at once. Go
''' reads values from the PlanInfo settings, each in its own Try, so a missing value stays empty
''' without losing the others. ID joins EditionID with the part of DocumentVersion before its first
''' dot, so "E" and "3.1" give "E3". Show opens the page only if the user clicks OK.
''' </summary>
<System.ComponentModel.DefaultProperty("Text")> Public Class OpenEdition
    Implements IDocumentAction, IDelayedInstructionAction

    Public Edition As String = ""

    Shared Sub Show(Optional ByVal Edition As String = "", Optional ByVal ID As String = "", Optional ByVal EditionID As String = "", Optional ByVal Version As String = "", Optional ByVal TemplateID As String = "", Optional ByVal DocumentVersion As String = "")
        If MessageBox.Show("This type of file cannot be opened immediately, continue to the web and find out more about how to open this file.", "Open File", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.OK Then Process.Start("http://corex.vendor.example/AppFeatures/OpenEdition.aspx?AppEdition=" & Edition & "&ID=" & ID & "&EditionID=" & EditionID & "&Version=" & Version & "&TemplateID=" & TemplateID & "&DocumentVersion=" & DocumentVersion)
    End Sub

    Public Sub Run(ByVal DocumentInfo As DocumentEventArgs) Implements IDocumentAction.Run
        If TypeOf (DocumentInfo) Is DocumentLoadEventArgs Then
            With CType(DocumentInfo, DocumentLoadEventArgs).DelayedInstructions
                Me.Document = DocumentInfo.Document
                .Add(Me)
            End With
        Else
            Me.Document = DocumentInfo.Document
            Me.Go()
        End If
    End Sub

    Public Document As IDocument

    Public Sub Go() Implements IDelayedInstructionAction.Go
        Dim ID As String = ""
        Dim TemplateID As String = ""
        Dim Version As String = ""
        Dim EditionID As String = ""
        Dim DocumentVersion As String = ""

        Try
            With Me.Document.ContentModel.Data.SettingGroups


                Try
                    ID = CType(.Item("PlanInfo").Item("EditionID").Value, String) & CType(.Item("PlanInfo").Item("DocumentVersion").Value, String).Split(".")(0)
                Catch ex As Exception
                End Try

                Try
                    EditionID = CType(.Item("PlanInfo").Item("EditionID").Value, String)
                Catch ex As Exception
                End Try

                Try
                    Version = CType(.Item("PlanInfo").Item("Version").Value, String)
                Catch ex As Exception
                End Try

                Try
                    TemplateID = CType(.Item("PlanInfo").Item("TemplateID").Value, String)
                Catch ex As Exception
                End Try

                Try
                    DocumentVersion = CType(.Item("PlanInfo").Item("DocumentVersion").Value, String)
                Catch ex As Exception
                End Try

            End With
        Catch ex As Exception
        End Try
        OpenEdition.Show(Edition, ID, EditionID, Version, TemplateID, DocumentVersion)
    End Sub

End Class
