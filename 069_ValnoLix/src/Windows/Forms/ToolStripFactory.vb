' Builds the editor's toolbars: a standard strip for clipboard, undo, spelling and insert actions,
' a format strip for font name, size, style, colour and zoom, and a second format strip for lists,
' indent, alignment, symbols and the HTML view. Each Create...ToolStrip method either fills a
' strip handed to the constructor or, when none was given, makes a new padded strip through the
' base class and names it. GetDefaultToolStrips calls the three builders in a fixed order, and one
' overload adds a navigation strip bound to a list. Buttons and combo boxes each get a lowercase
' ID string, most of which match the IDs CommandFactory creates.
Imports Renvetro.Editor.Windows.Forms
Imports System.Drawing.Text
Imports Renvetro.Data.Models
Imports System.ComponentModel

Namespace Windows.Forms
    Public Class ToolStripFactory
        Inherits ToolStripFactoryBase

        ''' <summary>
        ''' These hold strips supplied by the caller. When one is set, the matching Create method
        ''' adds its items to that strip instead of building a new one. Nothing means a new strip is
        ''' built.
        ''' </summary>
        Dim _existingToolstripStandard As ToolStrip
        Dim _existingToolstripFormat As ToolStrip
        Dim _existingToolstripFormat2 As ToolStrip

        ''' <summary>
        ''' Any of the three may be Nothing, and each is checked on its own. A caller can therefore
        ''' supply some strips and let the rest be created.
        ''' </summary>
        Public Sub New(ByVal existingToolstripStandard As ToolStrip, ByVal existingToolstripFormat As ToolStrip, ByVal existingToolstripFormat2 As ToolStrip)
            _existingToolstripStandard = existingToolstripStandard
            _existingToolstripFormat = existingToolstripFormat
            _existingToolstripFormat2 = existingToolstripFormat2
        End Sub

        ''' <summary>
        ''' Leaves all three fields Nothing, so every strip is created fresh through
        ''' CreateToolstripWithPadding and given its default name.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Returns the strips in the order standard, format, format2. When strips were passed to
        ''' the constructor, these are the same objects, now holding the added items.
        ''' </summary>
        Public Overloads Overrides Function GetDefaultToolStrips() As List(Of System.Windows.Forms.ToolStrip)
            Dim list As New List(Of System.Windows.Forms.ToolStrip)

            list.Add(CreateStandardToolStrip())
            list.Add(CreateFormatToolStrip())
            list.Add(CreateFormat2ToolStrip())

            Return list
        End Function

        ''' <summary>
        ''' Returns the same three strips plus a navigation strip built by the base class from the
        ''' bound list and its display and value members. The navigation strip comes fourth in the
        ''' list.
        ''' </summary>
        Public Overloads Overrides Function GetDefaultToolStrips(ByVal list As System.ComponentModel.IBindingList, ByVal navigationCaption As String, ByVal displayMember As String, ByVal valueMember As String) As System.Collections.Generic.List(Of System.Windows.Forms.ToolStrip)
            Dim listofToolstrips As New List(Of System.Windows.Forms.ToolStrip)

            listofToolstrips.Add(CreateStandardToolStrip())
            listofToolstrips.Add(CreateFormatToolStrip())
            listofToolstrips.Add(CreateFormat2ToolStrip())

            Dim navigationToolStrip As ToolStrip = CreateNavigationToolStrip(list, navigationCaption, displayMember, valueMember)

            listofToolstrips.Add(navigationToolStrip)

            ' The Properties and Notes buttons are appended after the navigation strip's own
            ' items. No Magenta transparency loop runs over this strip, unlike the other three.
            navigationToolStrip.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("properties", "properties", My.Resources.ResourcesTextEditor.Properties, "Topic Properties"))
            navigationToolStrip.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("notes", "notes", My.Resources.ResourcesTextEditor.Note, "Topic Notes"))

            Return listofToolstrips
        End Function

        Public Function CreateStandardToolStrip() As ToolStrip
            Dim standard As ToolStrip
            ' Items are appended, not replaced. Calling this twice with the same supplied strip
            ' adds every button a second time, and any items the strip already held stay ahead of
            ' these.
            If _existingToolstripStandard Is Nothing Then
                standard = CreateToolstripWithPadding()
                standard.Name = "StandardToolStrip"
            Else
                standard = _existingToolstripStandard
            End If

            'add standard toolstrip items
            standard.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Copy", "copy", My.Resources.ResourcesTextEditor.Copy, "Copy"))
            standard.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Cut", "cut", My.Resources.ResourcesTextEditor.Cut, "Cut"))
            standard.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Paste", "paste", My.Resources.ResourcesTextEditor.Paste, "Paste"))
            standard.Items.Add(New ToolStripSeparator())
            standard.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Undo", "undo", My.Resources.ResourcesTextEditor.Undo, "Undo"))
            standard.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Redo", "redo", My.Resources.ResourcesTextEditor.Redo, "Redo"))
            standard.Items.Add(New ToolStripSeparator())
            standard.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("SpellCheck", "spellcheck", My.Resources.ResourcesTextEditor.Spell, "SpellCheck"))
            standard.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Thesaurus", "thesaurus", My.Resources.ResourcesTextEditor.Thesaurus, "Thesaurus"))
            standard.Items.Add(New ToolStripSeparator())
            standard.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("InsertImage", "insertImage", My.Resources.ResourcesTextEditor.InsertImage, "InsertImage"))
            standard.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("InsertTable", "insertTable", My.Resources.ResourcesTextEditor.InsertTable, "InsertTable"))
            standard.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("InsertHyperlink", "insertHyperlink", My.Resources.ResourcesTextEditor.InsertHyperlink, "InsertHyperlink"))

            ' The loop runs over every item on the strip, including any a supplied strip already
            ' held, so magenta pixels in their images are drawn as transparent. Separators fail
            ' the TryCast and are skipped.
            For Each item As ToolStripItem In standard.Items
                Dim button As ToolStripButton = TryCast(item, ToolStripButton)

                If button IsNot Nothing Then
                    button.ImageTransparentColor = Color.Magenta
                End If
            Next

            Return standard
        End Function

        Public Function CreateFormatToolStrip() As ToolStrip
            Dim format As ToolStrip
            If _existingToolstripFormat Is Nothing Then
                format = CreateToolstripWithPadding()
                format.Name = "FormatToolStrip"
            Else
                format = _existingToolstripFormat
            End If

            'add format tool bar items
            format.Items.Add(CreateFontNameToolStripComboBox("FontName", "fontName"))
            format.Items.Add(CreateFontSizeToolStripComboBox("FontSize", "fontSize"))
            format.Items.Add(New ToolStripSeparator())
            format.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Bold", "bold", My.Resources.ResourcesTextEditor.Bold, "Bold"))
            format.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Italic", "italic", My.Resources.ResourcesTextEditor.Italic, "Italic"))
            format.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Underline", "underline", My.Resources.ResourcesTextEditor.underline, "Underline"))
            format.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Color", "color", My.Resources.ResourcesTextEditor.Color, "Color"))
            format.Items.Add(New ToolStripSeparator())
            format.Items.Add(CreateZoomToolStripComboBox("Zoom", "zoom"))

            ' Only ToolStripButton items are touched. The three combo boxes and the two separators
            ' are skipped.
            For Each item As ToolStripItem In format.Items
                Dim button As ToolStripButton = TryCast(item, ToolStripButton)

                If button IsNot Nothing Then
                    button.ImageTransparentColor = Color.Magenta
                End If
            Next

            Return format
        End Function

        Public Function CreateFormat2ToolStrip() As ToolStrip
            Dim format2 As ToolStrip
            If _existingToolstripFormat2 Is Nothing Then
                format2 = CreateToolstripWithPadding()
                format2.Name = "Format2ToolStrip"
            Else
                format2 = _existingToolstripFormat2
            End If

            ' If building any item throws, the exception is caught and the strip is returned
            ' holding only the items added before the failure. The transparency loop is then
            ' skipped as well.
            Try
                'add format tool bar items
                format2.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Numbering", "numbering", My.Resources.ResourcesTextEditor.List_Numbered, "Numbering"))
                format2.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Bullets", "bullets", My.Resources.ResourcesTextEditor.List_Bullets, "Bullets"))
                format2.Items.Add(New ToolStripSeparator())
                format2.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Outdent", "decreaseIndent", My.Resources.ResourcesTextEditor.Outdent, "Decrease Indent"))
                format2.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Indent", "increaseIndent", My.Resources.ResourcesTextEditor.Indent, "Increase Indent"))
                format2.Items.Add(New ToolStripSeparator())
                format2.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("AlignLeft", "alignLeft", My.Resources.ResourcesTextEditor.alignleft, "Align Left"))
                format2.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("AlignCenter", "alignCenter", My.Resources.ResourcesTextEditor.aligncenter, "Align Center"))
                format2.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("AlignRight", "alignRight", My.Resources.ResourcesTextEditor.alignright, "Align Right"))
                format2.Items.Add(New ToolStripSeparator())
                format2.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("Superscript", "superscript", My.Resources.ResourcesTextEditor.superscript, "Superscript"))
                format2.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("InsertSymbol", "insertSymbol", My.Resources.ResourcesTextEditor.SymbolHS, "Insert Symbol"))
                format2.Items.Add(ToolstripMenuItemFactory.CreateToolStripItem(Of ToolStripButton)("RawHTMLEditor", "rawHTMLEditor", My.Resources.ResourcesTextEditor.HTML, "Show HTML"))

                For Each item As ToolStripItem In format2.Items
                    Dim button As ToolStripButton = TryCast(item, ToolStripButton)

                    If button IsNot Nothing Then
                        button.ImageTransparentColor = Color.Magenta
                    End If
                Next
            Catch ex As Exception

            End Try

            Return format2
        End Function

        ''' <summary>
        ''' Creates Font name combobox and initializes list with installed fonts
        ''' </summary>
        ''' <returns>Initialized ComboBox</returns>
        Public Function CreateFontNameToolStripComboBox(ByVal name As String, ByVal commandID As String, Optional ByVal toolTipText As String = "Font Name") As ToolStripComboBox
            ' Tag holds the command ID. The combo is drawn in Arial at its default size, and
            ' because AutoSize is off, the 175-pixel width is kept.
            Dim fontNamesCombo As New ToolStripComboBox()
            fontNamesCombo.Tag = commandID
            With fontNamesCombo
                .Name = name
                .Font = New Font("Arial", fontNamesCombo.Font.Size, FontStyle.Regular)
                .Width = 175
                .AutoSize = False
                ' DropDownList lets the user pick only a listed family name, not type one.
                .DropDownStyle = ComboBoxStyle.DropDownList
                .ToolTipText = toolTipText
            End With

            ' The font collection is disposed at End Using. Only the family name strings are
            ' copied into the combo, so nothing in it depends on the disposed object.
            Using installedFonts As InstalledFontCollection = New InstalledFontCollection()

                Dim fontFamily As FontFamily
                For Each fontFamily In installedFonts.Families
                    fontNamesCombo.Items.Add(fontFamily.Name)
                Next
            End Using

            Return fontNamesCombo
        End Function

        '''<summary>
        '''Creates font size combo box and initializes it with some default values.
        '''</summary>
        '''<returns>Initialized ComboBox</returns>
        Public Function CreateFontSizeToolStripComboBox(ByVal name As String, ByVal commandID As String, Optional ByVal toolTipText As String = "Font Size") As ToolStripComboBox
            Dim fontSizeCombo As New ToolStripComboBox()
            fontSizeCombo.Tag = commandID
            With fontSizeCombo
                .Name = name
                ' Rebuilds a font from the combo's own family and size with a Regular style, so
                ' only the style is forced.
                .Font = New Font(fontSizeCombo.Font.FontFamily, fontSizeCombo.Font.Size, FontStyle.Regular)
                ' With AutoSize off, this fixed width of 50 holds however long the entries are.
                .Width = 50
                .AutoSize = False
                .DropDownStyle = ComboBoxStyle.DropDownList
                .ToolTipText = toolTipText
            End With

            ' Sizes are added as Integer values, not strings, so SelectedItem yields a boxed
            ' Integer such as 12. With DropDownList, a size outside these seven, such as 11,
            ' cannot be chosen here.
            fontSizeCombo.Items.Add(8)
            fontSizeCombo.Items.Add(10)
            fontSizeCombo.Items.Add(12)
            fontSizeCombo.Items.Add(14)
            fontSizeCombo.Items.Add(18)
            fontSizeCombo.Items.Add(24)
            fontSizeCombo.Items.Add(36)

            Return fontSizeCombo
        End Function

        ''' <summary>
        ''' Creates zoom ComboBox and initializes with list of zooms
        ''' </summary>
        ''' <returns>Initialized ComboBox</returns>
        Public Function CreateZoomToolStripComboBox(ByVal name As String, ByVal commandID As String, Optional ByVal toolTipText As String = "Zoom") As ToolStripComboBox
            Dim zoomCombo As New ToolStripComboBox()
            ' Tag holds the command ID "zoom" when called from CreateFormatToolStrip.
            zoomCombo.Tag = commandID
            With zoomCombo
                .Name = name
                .Font = New Font(zoomCombo.Font.FontFamily, zoomCombo.Font.Size, FontStyle.Regular)
                ' The 65-pixel width is kept because AutoSize is off.
                .Width = 65
                .AutoSize = False
                .DropDownStyle = ComboBoxStyle.DropDownList
                .ToolTipText = toolTipText
            End With

            ' Zoom levels are strings with a percent sign, listed from largest to smallest. A
            ' consumer reading SelectedItem gets, for example, "125%", and would have to strip the
            ' sign to obtain the number 125.
            zoomCombo.Items.Add("200%")
            zoomCombo.Items.Add("175%")
            zoomCombo.Items.Add("150%")
            zoomCombo.Items.Add("125%")
            zoomCombo.Items.Add("100%")
            zoomCombo.Items.Add("75%")
            zoomCombo.Items.Add("50%")

            Return zoomCombo
        End Function

    End Class
End Namespace
