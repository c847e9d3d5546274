Imports Renvetro.Data
Imports System.Windows.Forms
Imports System.Drawing


Public Class TablesControl


    Private WithEvents _item As SectionItem
    Public Property Item() As SectionItem
        Get
            Return _item
        End Get
        Set(ByVal value As SectionItem)
            ' The handlers below check Item for Nothing. While it is cleared, setting DataSource,
            ' SelectedValue and TableFont only updates the display and writes nothing back into
            ' value.
            _item = Nothing 'To prevent firing off events while binding

            If value IsNot Nothing Then
                ' A missing font is replaced on the incoming item itself with an Arial 10 default.
                ' This happens before the control is bound to it.
                If value.TableDefaultFont Is Nothing Then
                    value.TableDefaultFont = New Renvetro.Data.Styles.StyleFont("Arial", "10", False, False)
                End If

                uxDefaultTableStyle.DisplayMember = "DisplayText"
                uxDefaultTableStyle.ValueMember = "Value"
                ' DisplayMember and ValueMember are set before DataSource so the combo shows
                ' DisplayText from the start. The list is rebuilt every time Item is set.
                uxDefaultTableStyle.DataSource = ConvertEnumForBinding.CreateList(New PublishTableDefaultStyle, Global.Renvetro.Data.Sections.Windows.Forms.My.Resources.TableStyles.ResourceManager)
                ' SelectedValue only takes effect once DataSource is assigned.
                uxDefaultTableStyle.SelectedValue = value.TableDefaultStyle

                Me.TableFont = value.TableDefaultFont.Font
            End If

            _item = value


        End Set
    End Property

    Private Property HTMLExample() As String
        Get
            Return _HTMLExample
        End Get
        Set(ByVal value As String)
            _HTMLExample = value
            RefreshBrowserControl()
        End Set
    End Property
    Private _HTMLExample, _headStyle As String

    Private Sub uxModifyFont_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles uxModifyFont.Click

        With FontDialog1
            .MinSize = 6
            .MaxSize = 36
            .ShowColor = False
            .ShowEffects = False

            Try
                ' this is done insude of a Try-Catch block
                .Font = Item.TableDefaultFont.Font
                If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    TableFont = .Font
                End If
            Catch ex As Exception

            End Try

        End With

    End Sub


    ''' <summary>
    ''' Gets the font description for UI purposes
    ''' </summary>
    ''' <param name="item">item.Name will be used as the font name and item.Size as the size</param>
    ''' <returns>The font description as string</returns>
    ''' <remarks></remarks>
    Private Function GetFontDescription(ByVal item As Font) As String
        Dim result As String

        result = item.Name
        ' For example, a bold 10 pt Arial font gives "Arial, Bold, 10".
        If item.Bold And item.Italic Then
            result += ", Bold and Italic"
        ElseIf item.Bold Then
            result += ", Bold"
        ElseIf item.Italic Then
            result += ", Italic"
        Else
            result += ", Normal"
        End If

        result += ", " & item.Size.ToString

        Return result

    End Function

    Private Sub uxDefaultTableStyle_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles uxDefaultTableStyle.SelectedValueChanged

        Try
            ' this is done insude of a Try-Catch block
            If uxDefaultTableStyle.SelectedValue IsNot Nothing Then
                ' The resource key is the selected value's text plus "HTML". With no such
                ' resource, HTMLExample becomes Nothing and the browser keeps its previous page.
                HTMLExample = Global.Renvetro.Data.Sections.Windows.Forms.My.Resources.TableStyles.ResourceManager.GetString(uxDefaultTableStyle.SelectedValue.ToString & "HTML")

            End If
        Catch ex As Exception

        End Try

        ' The choice is written back only once Item is bound, so selections made while binding are
        ' not stored.
        If Item IsNot Nothing Then
            Item.TableDefaultStyle = CType(uxDefaultTableStyle.SelectedValue, PublishTableDefaultStyle)
        End If

    End Sub

    Private Sub TablesControl_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        'Refresh the control when set to visible
        If Me.Visible Then
            ' Pending window messages run before the preview reloads, and this can run other event
            ' handlers first.
            Application.DoEvents()
            RefreshBrowserControl()

        End If

    End Sub

    ''' <summary>
    ''' Generates a string of css styles that will style the text in an HTML document using System.Drawing.Font object.
    ''' </summary>
    ''' <param name="font">The font object used to generate the style element of an HTML page</param>
    ''' <returns>A string of the style command to be used inside a style element of html</returns>
    ''' <remarks></remarks>
    Private Function GetStyleString(ByVal font As Font) As String
        Dim result As String

        result = "FONT-FAMILY: " & font.Name & ";"
        ' For example, bold Arial 10 gives "FONT-FAMILY: Arial; FONT-SIZE: 10pt; FONT-WEIGHT:
        ' bold;".
        result += " FONT-SIZE: " & font.Size & "pt;"

        If font.Bold Then result += " FONT-WEIGHT: bold;"

        If font.Italic Then result += " FONT-STYLE: italic;"

        Return result

    End Function


    Public Property TableFont() As Font
        Get
            Return _tableFont
        End Get
        Set(ByVal value As Font)
            _tableFont = value

            If Not value Is Nothing Then
                'Update the textbox with the font Description and regenerate the csv style
                uxFontDescription.Text = GetFontDescription(value)

                'Update the browser.
                RefreshBrowserControl()

                'Binding if there is any*******
                If Item IsNot Nothing Then
                    If Item.TableDefaultFont IsNot Nothing Then
                        ' The font is replaced only when the item already has one. The Item setter
                        ' guarantees this for bound items.
                        Item.TableDefaultFont.Font = value
                    End If
                End If
            End If
        End Set
    End Property
    Private _tableFont As Font

    Private Sub RefreshBrowserControl()
        'Refresh the style and no image browser control
        If TableFont IsNot Nothing AndAlso HTMLExample IsNot Nothing Then
            Dim strStyle, strStamp As String

            strStyle = GetStyleString(TableFont)
            ' Replace uses a binary compare, so only an exact upper-case <HTML> tag matches.
            ' Otherwise no style is injected.
            strStamp = Replace(HTMLExample, "<HTML>", "<HTML><HEAD><STYLE>body, table, td {" & strStyle & "}</STYLE></HEAD>")

            WebBrowser1.DocumentText = strStamp

        ElseIf Not HTMLExample Is Nothing Then
            WebBrowser1.DocumentText = HTMLExample

        End If

    End Sub

End Class
