' Holds a document's named styles, keyed by ID, and turns them into XML or into a CSS <style>
' block. It also builds preset style sets for whole documents and for tables.
' CreateDefaultDocumentStyles fills a fresh collection with heading, text and font styles. Table
' presets enter through either CreateTableStyle overload; the enum overload first swaps an
' uninstalled Arial Narrow for Arial, then calls one private builder. Each builder returns a
' "Table" StyleItem, and most give it a nested Styles collection holding part styles such as first
' row, headers, subtotals or striped rows. HTML output walks each StyleItem, which asks its
' StyleFont, borders and spacing for CSS text.
Imports Renvetro.Data.Sections
Imports Renvetro.Data.Styles.StyleBorders

Namespace Styles
    ''' <summary>
    '''   Класс для работы со стилевой коллекцией документа
    ''' </summary>
	<System.Xml.Serialization.XmlRoot("Styles"), CLSCompliant(True)> _
	Public Class StyleCollection
		Inherits System.Collections.ObjectModel.KeyedCollection(Of String, StyleItem)
        ''' <summary> Returns key item </summary>
        ''' <returns>System.String</returns>
		Protected Overrides Function GetKeyForItem(ByVal item As StyleItem) As String
			' The ID is the lookup key, so adding a second item with an ID already present makes
			' the base KeyedCollection throw. Every preset below keeps its IDs distinct within one
			' collection.
			Return item.ID
		End Function
        ''' <summary>  Restores StyleCollection from string serialized by XML </summary>
        ''' <param name="serializedData">string serialized by XML </param>
		Public Sub Deserialize(ByVal serializedData As String)
			' Deserialize and Serialize both wrap this very instance in a helper typed on
			' StyleCollection and leave the XML work to it.
			Dim helper As XMLSerializerHelper(Of StyleCollection) = New XMLSerializerHelper(Of StyleCollection)(Me)
			helper.Deserialize(serializedData)
		End Sub
        ''' <summary> Serializes current object to string by using XML </summary>
        ''' <returns>serialized string</returns>
		Public Function Serialize() As String
			Dim helper As XMLSerializerHelper(Of StyleCollection) = New XMLSerializerHelper(Of StyleCollection)(Me)
			Return helper.Serialize()
		End Function
        ''' <summary> Serializes current object to string using HTML CSS </summary>
        ''' <returns>serialized string</returns>
		Public Function SerializeToHTML() As String
			' The output is the open tag, then each item on its own tab-indented line in
			' collection order, then the closing tag. An empty collection gives only the two tags.
			' With only the "Document" style, the middle line is BODY {font: ...}.
			Dim s As String = "<style type=""text/css"">"
			For Each it As StyleItem In Me
				s &= System.Environment.NewLine & ControlChars.Tab & it.SerializeToHTML
			Next
			s &= System.Environment.NewLine & "</style>"
			Return s
		End Function
        ''' <summary> Creates default document style collection.</summary>
        ''' <returns>default display StyleCollection</returns>
        Public Shared Function CreateDefaultDocumentStyles() As StyleCollection
            ' Builds new objects on every call, so a caller can edit the result without affecting
            ' a collection returned by an earlier call.
            Dim col As StyleCollection = New StyleCollection
            ' "Document" is written to CSS as the BODY rule; the other IDs here become class
            ' selectors such as .H1.
            Dim def As StyleItem = New StyleItem("Document", "Verdana", "10", False, False)

            ' Heading sizes step down from 24 to 8 points, all bold. Sizes are kept as strings.
            Dim he1 As StyleItem = New StyleItem("H1", "Verdana", "24", True, False)
            Dim he2 As StyleItem = New StyleItem("H2", "Verdana", "18", True, False)
            Dim he3 As StyleItem = New StyleItem("H3", "Verdana", "14", True, False)
            Dim he4 As StyleItem = New StyleItem("H4", "Verdana", "12", True, False)
            Dim he5 As StyleItem = New StyleItem("H5", "Verdana", "10", True, False)
            Dim he6 As StyleItem = New StyleItem("H6", "Verdana", "8", True, False)

            ' "+1" and "-1" pass through the StyleFont Size setter unchanged, because 1 and -1 are
            ' not above 40, so these two keep their relative form.
            Dim big As StyleItem = New StyleItem("Big", "Verdana", "+1", False, False)
            Dim sm As StyleItem = New StyleItem("Small", "Verdana", "-1", False, False)
            ' Strong sets only bold; its font name and size stay Nothing.
            Dim st As StyleItem = New StyleItem("Strong", Nothing, Nothing, True, False)

            Dim hea As StyleItem = New StyleItem("Headings", "Arial", "12", True, False)
            Dim sub1 As StyleItem = New StyleItem("SubHeadings", "Arial", "12", True, False)

            Dim t As StyleItem = New StyleItem("TopicFont", "Verdana", "10", False, False)

            ' The insertion order here is the order in which SerializeToHTML writes the rules.
            col.Add(def)
            col.Add(he1)
            col.Add(he2)
            col.Add(he3)
            col.Add(he4)
            col.Add(he5)
            col.Add(he6)
            col.Add(big)
            col.Add(sm)
            col.Add(st)
            col.Add(hea)
            col.Add(sub1)
            col.Add(t)

            Return col
        End Function

        ''' <summary> Creates default table style for Word-type document</summary>
        ''' <returns>Style item with type of default Table object of Word-type document</returns>
         Public Shared Function CreateTableStyle(ByVal tableFont As Font, ByVal styleID As String) As StyleItem
            ' Accepts each preset name with or without the "Table." prefix, so "List6" and
            ' "Table.List6" both select List6.
            Dim e As PublishTableDefaultStyle
            Select Case styleID
                Case "Colorful2", "Table.Colorful2"
                    e = PublishTableDefaultStyle.Colorful2
                Case "Columns5", "Table.Columns5"
                    e = PublishTableDefaultStyle.Columns5
                Case "Simple1", "Table.Simple1"
                    e = PublishTableDefaultStyle.Simple1
                Case "List6", "Table.List6"
                    e = PublishTableDefaultStyle.List6
                Case "Normal", "Table.Normal"
                    e = PublishTableDefaultStyle.Normal
                Case "Classic1", "Table.Classic1"
                    e = PublishTableDefaultStyle.Classic1
                ' Any other ID, including Nothing, returns Nothing instead of a style, so callers
                ' get no style to use.
                Case Else
                    Return Nothing
            End Select
            ' Delegates to the enum overload, so the font substitution and the non-null Styles
            ' guarantee apply here too.
            Return CreateTableStyle(tableFont, e)

         End Function

        ''' <summary> Creates default table style for Word-type document</summary>
        ''' <returns>Style item with type of default Table object of Word-type document</returns>
        Public Shared Function CreateTableStyle(ByVal tableFont As Font, ByVal style As PublishTableDefaultStyle) As StyleItem
            'проверяем наличие шрифта Arial Narrow
            'обычно Arial Narrow используется в стандартных таблицах MS Word
            'но не все установки OS содержат этот шрифт
            Dim tf As Font = Nothing
            ' Only the exact name "Arial Narrow" triggers the installed-font scan; any other font
            ' goes straight to the builders.
            If tableFont.Name = "Arial Narrow" Then
                Dim ex As Boolean = False
                ' Stops at the first matching family. The font collection is disposed as soon as
                ' the scan ends.
                Dim fonts As New System.Drawing.Text.InstalledFontCollection
                Dim f As FontFamily
                For Each f In fonts.Families
                    If f.Name = "Arial Narrow" Then
                        ex = True
                        Exit For
                    End If
                Next
                fonts.Dispose()
                ' The replacement keeps the size and the bold/italic flags, but drops any other
                ' style bits of the original, such as underline.
                If Not ex Then
                    With tableFont
                        If .Bold And .Italic Then
                            'Bold and Italic
                            tf = New Font("Arial", .Size, FontStyle.Bold Or FontStyle.Italic)
                        ElseIf .Bold Then
                            'Bold
                            tf = New Font("Arial", .Size, FontStyle.Bold)
                        ElseIf .Italic Then
                            'Italic
                            tf = New Font("Arial", .Size, FontStyle.Italic)
                        Else
                            'regular
                            tf = New Font("Arial", .Size)
                        End If
                    End With
                    ' Rebinding the parameter makes every builder below read Arial. The caller's
                    ' own Font object is left as it was and is not disposed here.
                    tableFont = tf
                End If
            End If

            ' Each builder copies only the font's name, size, bold and italic into a new
            ' StyleItem, which is why tf can be disposed right after the Select.
            Dim t As StyleItem
            Select Case style
                Case PublishTableDefaultStyle.Classic1
                    t = CreateTableStyle_Classic1(tableFont)
                Case PublishTableDefaultStyle.Colorful2
                    t = CreateTableStyle_Colorful2(tableFont)
                Case PublishTableDefaultStyle.Columns5
                    t = CreateTableStyle_Columns5(tableFont)
                Case PublishTableDefaultStyle.Simple1
                    t = CreateTableStyle_Simple1(tableFont)
                Case PublishTableDefaultStyle.List6
                    t = CreateTableStyle_List6(tableFont)
                Case PublishTableDefaultStyle.Normal
                    t = CreateTableStyle_Normal(tableFont)
                ' Reached only for an enum value not listed above. That path ignores tableFont and
                ' returns the fixed Arial 8 style.
                Case Else
                    t = CreateDefaultTableStyle()
            End Select
            ' Disposes only the substitute font created above.
            If tf IsNot Nothing Then tf.Dispose()

            ' Normal and Simple1 leave Styles unset, so this line ensures every returned table
            ' style has a non-null nested collection.
            If t.Styles Is Nothing Then t.Styles = New StyleCollection
            Return t
        End Function


        ''' <summary> Creates default table style for Word-type document</summary>
        ''' <returns>Style item with type of default Table object of Word-type document</returns>
        Public Shared Function CreateDefaultTableStyle() As StyleItem
            ' Uses a fixed Arial 8 whatever font the caller has, yet its Tag reads the same as the
            ' Classic1 preset's Tag.
            Dim t As StyleItem = New StyleItem("Table", "Arial", "8", False, False)
            t.Tag = "PublishTableDefaultStyle.Classic1"
            t.Styles = New StyleCollection
            ' ColorTranslator.ToHtml turns the known colors into HTML color strings. The first row
            ' and the first header both get white text on black.
            Dim firstrow As StyleItem = New StyleItem("TableFirstRow", "Arial", "8", True, False)
            With firstrow
                .BackColor = ColorTranslator.ToHtml(Color.Black)
                .ForeColor = ColorTranslator.ToHtml(Color.White)
            End With
            t.Styles.Add(firstrow)

            Dim head1 As StyleItem = New StyleItem("TableHeader1", "Arial", "8", True, False)
            With head1
                .BackColor = ColorTranslator.ToHtml(Color.Black)
                .ForeColor = ColorTranslator.ToHtml(Color.White)
            End With
            t.Styles.Add(head1)

            ' The second header level is lighter: black text on light gray.
            Dim head2 As StyleItem = New StyleItem("TableHeader2", "Arial", "8", True, False)
            With head2
                .BackColor = ColorTranslator.ToHtml(Color.LightGray)
                .ForeColor = ColorTranslator.ToHtml(Color.Black)
            End With
            t.Styles.Add(head2)

            ' Subtotal and last row differ from the body font only by being bold with a medium
            ' black top border.
            Dim stot As StyleItem = New StyleItem("TableSubtotal", "Arial", "8", True, False)
            stot.Borders = New StyleBorders
            stot.Borders.EdgeTop = New StyleBorder(LineWeight.Medium, "black")
            t.Styles.Add(stot)

            Dim lastrow As StyleItem = New StyleItem("TableLastRow", "Arial", "8", True, False)
            lastrow.Borders = New StyleBorders
            lastrow.Borders.EdgeTop = New StyleBorder(LineWeight.Medium, "black")
            t.Styles.Add(lastrow)
            Return t
        End Function

        ''' <summary>
        ''' Normal preset: the table font alone, with no borders, colors or part styles. Its Styles
        ''' is filled in later by CreateTableStyle.
        ''' </summary>
        Private Shared Function CreateTableStyle_Normal(ByVal tableFont As Font) As StyleItem
            ' tableFont.Size is a Single handed to a String parameter, so it is converted to text.
            ' It then passes through the Size setter, where values above 40 may be scaled.
            Dim t As StyleItem = New StyleItem("Table", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            t.Tag = "PublishTableDefaultStyle.Normal"
            Return t
        End Function

        ''' <summary>
        ''' Simple1 draws medium green rules above and below the whole table and has no part styles.
        ''' </summary>
        Private Shared Function CreateTableStyle_Simple1(ByVal tableFont As Font) As StyleItem
            Dim t As StyleItem = New StyleItem("Table", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            t.Tag = "PublishTableDefaultStyle.Simple1"
            t.Borders = New StyleBorders
            t.Borders.EdgeTop = New StyleBorder(LineWeight.Medium, "green")
            t.Borders.EdgeBottom = New StyleBorder(LineWeight.Medium, "green")

            Return t
        End Function

        ''' <summary>
        ''' Colorful2 gives the table a pale background and four part styles: maroon first row,
        ''' bordered last row, silver last column and italic first column.
        ''' </summary>
        Private Shared Function CreateTableStyle_Colorful2(ByVal tableFont As Font) As StyleItem
            Dim t As StyleItem = New StyleItem("Table", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            t.Tag = "PublishTableDefaultStyle.Colorful2"
            t.BackColor = "#ffffef"
            t.Borders = New StyleBorders
            ' The bottom edge uses StyleBorder's parameterless defaults, unlike the explicit
            ' weights and colors used everywhere else.
            t.Borders.EdgeBottom = New StyleBorder()

            t.Styles = New StyleCollection
            'first row
            Dim firstrow As StyleItem = New StyleItem("TableFirstRow", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            firstrow.Borders = New StyleBorders
            ' A medium black line sits above the first row, which shows white text on maroon.
            firstrow.Borders.EdgeTop = New StyleBorder(LineWeight.Medium, "black")
            firstrow.BackColor = "maroon"
            firstrow.ForeColor = "white"

            t.Styles.Add(firstrow)

            'last row
            Dim lastrow As StyleItem = New StyleItem("TableLastRow", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            lastrow.Borders = New StyleBorders
            ' A medium black line closes the table under the last row.
            lastrow.Borders.EdgeBottom = New StyleBorder(LineWeight.Medium, "black")
            t.Styles.Add(lastrow)

            'Last column
            Dim lastcolumn As StyleItem = New StyleItem("TableLastColumn", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            lastcolumn.BackColor = "silver"
            t.Styles.Add(lastcolumn)

            'First column
            Dim firstcolumn As StyleItem = New StyleItem("TableFirstColumn", tableFont.Name, tableFont.Size, tableFont.Bold, True)
            t.Styles.Add(firstcolumn)


            Return t
        End Function


        ''' <summary>
        ''' List6 draws a medium black box around the table and adds two row styles, TREven and
        ''' TROdd, with light and dark grey backgrounds.
        ''' </summary>
        Private Shared Function CreateTableStyle_List6(ByVal tableFont As Font) As StyleItem
            Dim t As StyleItem = New StyleItem("Table", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            t.Tag = "PublishTableDefaultStyle.List6"
            t.Borders = New StyleBorders
            t.Borders.EdgeTop = New StyleBorder(LineWeight.Medium, "black")
            t.Borders.EdgeLeft = New StyleBorder(LineWeight.Medium, "black")
            t.Borders.EdgeRight = New StyleBorder(LineWeight.Medium, "black")
            t.Borders.EdgeBottom = New StyleBorder(LineWeight.Medium, "black")
            t.Styles = New StyleCollection
            Dim even As StyleItem = New StyleItem("TREven", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            even.BackColor = "#bfbfbf"
            t.Styles.Add(even)
            ' The even variable is reused for the odd-row item. The first item is already in the
            ' collection, so reassigning the variable does not change it.
            even = New StyleItem("TROdd", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            even.BackColor = "#7f7f7f"
            t.Styles.Add(even)
            Return t
        End Function

        ''' <summary>
        ''' Columns5 draws a medium black box and adds a silver TDEven cell style, followed by
        ''' header, subtotal and last-row styles.
        ''' </summary>
        Private Shared Function CreateTableStyle_Columns5(ByVal tableFont As Font) As StyleItem
            Dim t As StyleItem = New StyleItem("Table", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            t.Tag = "PublishTableDefaultStyle.Columns5"
            t.Borders = New StyleBorders
            t.Borders.EdgeTop = New StyleBorder(LineWeight.Medium, "black")
            t.Borders.EdgeLeft = New StyleBorder(LineWeight.Medium, "black")
            t.Borders.EdgeRight = New StyleBorder(LineWeight.Medium, "black")
            t.Borders.EdgeBottom = New StyleBorder(LineWeight.Medium, "black")
            t.Styles = New StyleCollection
            Dim even As StyleItem = New StyleItem("TDEven", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            even.BackColor = "silver"
            t.Styles.Add(even)

            Dim head1 As StyleItem = New StyleItem("TableHeader1", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            head1.Borders = New StyleBorders
            ' A thin line under the first header separates it from the body; TableHeader2 below
            ' gets only the font.
            head1.Borders.EdgeBottom = New StyleBorder(LineWeight.Thin, "black")
            t.Styles.Add(head1)

            Dim head2 As StyleItem = New StyleItem("TableHeader2", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            t.Styles.Add(head2)

            Dim stot As StyleItem = New StyleItem("TableSubtotal", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            stot.Borders = New StyleBorders
            stot.Borders.EdgeTop = New StyleBorder(LineWeight.Thin, "black")
            t.Styles.Add(stot)

            Dim lastrow As StyleItem = New StyleItem("TableLastRow", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            lastrow.Borders = New StyleBorders
            ' The last row gets a thin top and a medium bottom edge, so the table closes with the
            ' heavier line.
            lastrow.Borders.EdgeTop = New StyleBorder(LineWeight.Thin, "black")
            lastrow.Borders.EdgeBottom = New StyleBorder(LineWeight.Medium, "black")
            t.Styles.Add(lastrow)
            Return t
        End Function

        ''' <summary>
        ''' Classic1 has no outer box, only horizontal rules. A medium line goes above the first
        ''' row, and thin lines go under both header levels. Thin lines also go above both subtotal
        ''' levels, and the last row has a thin line above and a medium line below.
        ''' </summary>
        Private Shared Function CreateTableStyle_Classic1(ByVal tableFont As Font) As StyleItem
            Dim t As StyleItem = New StyleItem("Table", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            t.Tag = "PublishTableDefaultStyle.Classic1"

            t.Styles = New StyleCollection

            'first row
            Dim firstrow As StyleItem = New StyleItem("TableFirstRow", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            firstrow.Borders = New StyleBorders
            firstrow.Borders.EdgeTop = New StyleBorder(LineWeight.Medium, "black")
            t.Styles.Add(firstrow)

            Dim head1 As StyleItem = New StyleItem("TableHeader1", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            head1.Borders = New StyleBorders
            head1.Borders.EdgeBottom = New StyleBorder(LineWeight.Thin, "black")
            t.Styles.Add(head1)

            Dim head2 As StyleItem = New StyleItem("TableHeader2", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            head2.Borders = New StyleBorders
            head2.Borders.EdgeBottom = New StyleBorder(LineWeight.Thin, "black")
            t.Styles.Add(head2)

            Dim stot As StyleItem = New StyleItem("TableSubtotal", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            stot.Borders = New StyleBorders
            stot.Borders.EdgeTop = New StyleBorder(LineWeight.Thin, "black")
            t.Styles.Add(stot)

            ' A second subtotal level is styled the same as the first, so both can be told apart
            ' by ID alone.
            Dim stot2 As StyleItem = New StyleItem("TableSubtotal2", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            stot2.Borders = New StyleBorders
            stot2.Borders.EdgeTop = New StyleBorder(LineWeight.Thin, "black")
            t.Styles.Add(stot2)

            'last row
            Dim lastrow As StyleItem = New StyleItem("TableLastRow", tableFont.Name, tableFont.Size, tableFont.Bold, tableFont.Italic)
            lastrow.Borders = New StyleBorders
            lastrow.Borders.EdgeTop = New StyleBorder(LineWeight.Thin, "black")
            lastrow.Borders.EdgeBottom = New StyleBorder(LineWeight.Medium, "black")
            t.Styles.Add(lastrow)

            Return t
        End Function

    End Class

End Namespace
