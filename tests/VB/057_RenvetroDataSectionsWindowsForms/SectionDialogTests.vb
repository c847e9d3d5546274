Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Renvetro.Data
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Data.Sections
Imports Renvetro.Data.Sections.Windows.Forms
Imports Xunit

''' <summary>
''' xUnit runs the tests of one collection one at a time, so the dialogs opened here never overlap
''' with windows from other tests in the "Wizard windows" collection.
''' </summary>
<Collection("Wizard windows")>
Public Class SectionDialogTests

    ''' <summary>
    ''' A minimal plan: one section, PlanBody, titled "Plan Body", empty setting groups, and a Main
    ''' outline whose only node points at it. The second test splices an Introduction section in
    ''' ahead of PlanBody with a string Replace.
    ''' </summary>
    Private Const PlanXml As String = _
        "<FenbeTix Ver=""10.0.0""><DataGroups><Sections ID=""Sections"">" & _
        "<SectionItem ID=""PlanBody""><Title>Plan Body</Title></SectionItem></Sections></DataGroups>" & _
        "<SettingGroups><PlanSettings ID=""PlanSettings""/><TableSettings ID=""TableSettings""/><PlanInfo ID=""PlanInfo""/></SettingGroups>" & _
        "<RelationshipGroups><Relationships ID=""Main""><RelationNode ID=""Sections/PlanBody""/></Relationships></RelationshipGroups></FenbeTix>"

    ''' <summary>
    ''' Searches parent's descendants depth-first, but not parent itself. Each child is tested, then
    ''' its own subtree is searched before the next sibling, so the first match in that order wins.
    ''' Returns Nothing when no control matches.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(parent As Control) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T Then Return CType(c, T)
            Dim found As T = Find(Of T)(c)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ' Runs Answer on the section dialog once the command has opened it.
    Private Shared Sub WhenShown(answer As Action(Of Form))
        ' The ticks come through the UI thread's message loop and poll every 200 ms. The timer
        ' stops before calling answer, so each answer runs once. It is armed before Execute, so it
        ' is already waiting when the dialog opens. SingleOrDefault throws if two section dialogs
        ' are open at once.
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As SectionDialog = Application.OpenForms.OfType(Of SectionDialog).SingleOrDefault
                                   If dialog Is Nothing Then Return
                                   timer.Stop()
                                   answer(dialog)
                               End Sub
        timer.Start()
    End Sub

    ' The sections command opens the page asked for; fonts, the table style and the section's
    ' defaults (header, footer, margins, numbering) are kept in the plan on OK, and changes are
    ' put back on Cancel.
    <Fact>
    Public Sub SectionSettingsAreSavedOnOkAndPutBackOnCancel()
        Dim path As String = IO.Path.GetTempFileName()
        Try
            File.WriteAllText(path, PlanXml)
            Dim model As New FenbeTixModel
            model.OpenDocument(path)
            Dim command As New SectionsCommand(model)
            ' With a page named, the command opens the first section.
            Dim section As SectionItem = CType(command.Sections.Item(0), SectionItem)

            WhenShown(Sub(dialog)
                          ' The tables page is expected because Execute is called with the page
                          ' name "tables".
                          Assert.Equal("tables", Find(Of TabControl)(dialog).SelectedTab.Name)
                          Find(Of FontsControl)(dialog).HeadingsFont = New Font("Arial", 16, FontStyle.Bold)
                          ' The ComboBox used is the first one Find meets inside the
                          ' TablesControl.
                          Find(Of ComboBox)(Find(Of TablesControl)(dialog)).SelectedValue = PublishTableDefaultStyle.List6
                          dialog.DialogResult = DialogResult.OK
                      End Sub)
            command.Execute("tables")
            ' Save writes the model back to path and a fresh model reads it, so the asserts below
            ' see only what reached the file.
            model.Save()

            Dim reopened As New FenbeTixModel
            reopened.OpenDocument(path)
            Dim saved As SectionItem = CType(reopened.Data.DataGroups(section.DataGroup.ID)(section.ID), SectionItem)
            Assert.Equal(16.0F, saved.HeadingsFont.Font.Size)
            Assert.True(saved.HeadingsFont.Font.Bold)
            Assert.Equal(PublishTableDefaultStyle.List6, saved.TableDefaultStyle)
            ' PlanXml gives the section no header, footer, margins or numbering. These four
            ' asserts check what the file holds for fields the answer never touched.
            Assert.Equal("My Plan Title", saved.Header.TextCenter)
            Assert.Equal("Page [PAGE#]", saved.Footer.TextRight)
            Assert.Equal(0.5F, saved.PageSetup.Margins.Bottom)
            Assert.True(saved.Numbering.Visible)

            ' This round works on the same model, where the headings font is already 16 from the
            ' first round. The answer sets it to 8 and then cancels.
            WhenShown(Sub(dialog)
                          Find(Of FontsControl)(dialog).HeadingsFont = New Font("Arial", 8)
                          dialog.DialogResult = DialogResult.Cancel
                      End Sub)
            ' The item is taken from the model's data rather than from command.Sections, and
            ' passed to the Execute overload that takes an item.
            Dim shown As SectionItem = CType(model.Data.DataGroups(section.DataGroup.ID)(section.ID), SectionItem)
            command.Execute(shown)
            ' It is still 16, not 8, so the cancelled change did not stay on the item.
            Assert.Equal(16.0F, shown.HeadingsFont.Font.Size)
        Finally
            File.Delete(path)
        End Try
    End Sub

    ' An edit on one section, kept through a change of page, stays on that section
    ' (the strip still shows it) when another section is picked from the strip.
    <Fact>
    Public Sub EachSectionKeepsItsOwnEdits()
        Dim path As String = IO.Path.GetTempFileName()
        Try
            ' Introduction now comes first in the Sections group, ahead of PlanBody.
            File.WriteAllText(path, PlanXml.Replace("<SectionItem ID=""PlanBody"">", "<SectionItem ID=""Introduction""><Title>Introduction</Title></SectionItem><SectionItem ID=""PlanBody"">"))
            Dim model As New FenbeTixModel
            model.OpenDocument(path)
            Dim command As New SectionsCommand(model)
            ' Filled from inside the answer, and read after the page switch, so the assert can
            ' check which section the strip still shows.
            Dim shown As String = Nothing
            WhenShown(Sub(dialog)
                          Dim strip As ToolStripComboBox = Find(Of ToolStrip)(dialog).Items.OfType(Of ToolStripComboBox).First()
                          ' Controls.Find with True searches all descendants, and (0) throws if no
                          ' control has that name.
                          Dim numbering As CheckBox = CType(dialog.Controls.Find("uxItemNumbering", True)(0), CheckBox)
                          numbering.Focus()
                          numbering.Checked = False
                          ' Index 1 is the second page; the strip's text is read after this
                          ' switch.
                          Find(Of TabControl)(dialog).SelectedIndex = 1
                          shown = strip.Text
                          strip.SelectedIndex = 0
                          dialog.DialogResult = DialogResult.OK
                      End Sub)
            ' This time the section is looked up by its ID instead of by position.
            command.Execute(command.Sections.Item("PlanBody"))
            model.Save()

            Dim reopened As New FenbeTixModel
            reopened.OpenDocument(path)
            ' Reads Numbering.Visible for a section ID from the reopened file.
            Dim saved = Function(id As String) CType(reopened.Data.DataGroups("Sections")(id), SectionItem).Numbering.Visible
            Assert.Equal("Plan Body", shown)
            ' Only PlanBody was unchecked. Introduction, picked afterwards, keeps visible
            ' numbering, the same value the first test saw saved.
            Assert.Equal({False, True}, {saved("PlanBody"), saved("Introduction")})
        Finally
            File.Delete(path)
        End Try
    End Sub

End Class
