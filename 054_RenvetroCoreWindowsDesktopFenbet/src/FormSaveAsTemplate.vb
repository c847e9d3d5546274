' Dialog that collects a template title, a description and two include options for a document. Go
' fills the fields from the document's PlanInfo settings and shows the form modally. Only on OK
' does it strip content and write the choices back. Go returns True only for OK. The buttons only
' set or leave DialogResult, and Go acts on it after ShowDialog returns.
Imports System.Windows.Forms
Imports Renvetro.Core.HelpSystem
Imports Renvetro.Core.Windows.Desktop
Imports Renvetro.Core.Windows.Navigation
Imports Renvetro.Data.Command
Imports Renvetro.Data
Imports Renvetro.Data.Fenbetix
Imports Renvetro.GUI
Imports Renvetro.Core.TemplateCreator
Public Class FormSaveAsTemplate


    Implements ITemplateCreator


    Public Function Go(ByVal Document As Document.IDocument, ByVal Parent As Object) As Boolean Implements ITemplateCreator.Go

        ' A stored template title comes first; the plan's own title is used when that is missing
        ' or empty.
        TextBoxTitle.Text = Document.ContentModel.Data.SettingGroups("PlanInfo")("TemplateTitle").Value

        If String.IsNullOrEmpty(TextBoxTitle.Text) Then
            TextBoxTitle.Text = Document.ContentModel.Data.SettingGroups("PlanSettings")("Title").Value
        End If

        TextBoxDescription.Text = Document.ContentModel.Data.SettingGroups("PlanInfo")("TemplateDescription").Value

        CheckBoxTableData.Checked = Document.ContentModel.Data.SettingGroups("PlanInfo")("TemplateIncludeTables").Value

        CheckBoxTopicText.Checked = Document.ContentModel.Data.SettingGroups("PlanInfo")("TemplateIncludeTopics").Value

        ' Cancel just closes the form. Closing a modal form with no result set makes ShowDialog
        ' return Cancel, so Go returns False.
        If ShowDialog(Parent) = System.Windows.Forms.DialogResult.OK Then

            ' This clears the table blocks and topic text of the document handed in, the copy
            ' that becomes the template, and saves each item. The open plan keeps them.
            If CheckBoxTableData.Checked = False Then

                For Each TableItem As TableItem In Document.ContentModel.Data.DataGroups("Tables")
                    TableItem.Tableblocks.Clear()
                    TableItem.Save()
                Next

            End If

            If CheckBoxTopicText.Checked = False Then

                For Each TopicItem As TopicItem In Document.ContentModel.Data.DataGroups("Topics")
                    TopicItem.Text = String.Empty
                    TopicItem.Save()
                Next

            End If

            ' The settings are written only after any clearing, so they record exactly what the
            ' saved items now hold.
            Document.ContentModel.Data.SettingGroups("PlanInfo").Add("TemplateTitle", TextBoxTitle.Text)
            Document.ContentModel.Data.SettingGroups("PlanInfo").Add("TemplateDescription", TextBoxDescription.Text)
            Document.ContentModel.Data.SettingGroups("PlanInfo").Add("TemplateIncludeTables", CheckBoxTableData.Checked)
            Document.ContentModel.Data.SettingGroups("PlanInfo").Add("TemplateIncludeTopics", CheckBoxTopicText.Checked)

            Return True

        Else
            Return False
        End If

    End Function


    Private Sub FormSaveAsTemplate_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' The system icon-title font replaces the designer font when the form loads.
        Font = System.Drawing.SystemFonts.IconTitleFont

    End Sub


    Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOk.Click

        DialogResult = System.Windows.Forms.DialogResult.OK

        Close()

    End Sub


    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click

        Close()

    End Sub


End Class
