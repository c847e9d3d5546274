' Shows a grid of clickable labels, one for each character code from 33 to 255, drawn in the font
' picked from a combo box that Initialize fills. A click enlarges a label and makes it the
' selection, and resumeState first shrinks the previous selection back. The host dialog and
' GetSymbolHTML read the selection from curSymbolBox. Choosing another font rebuilds the whole
' grid and clears the selection.
Imports Microsoft.VisualBasic.ControlChars
Imports System.Environment

Namespace Windows.Forms
Public Class InsertSymbol

    ''' <summary>
    ''' Holds the currently enlarged label, or Nothing before any click and after each grid rebuild.
    ''' </summary>
    Public curSymbolBox As Label
    ''' <summary>
    ''' Every label shares smallFont and bigFont, and writeSymbols disposes and recreates both each
    ''' time it runs.
    ''' </summary>
    Public smallFont As Font
    Public bigFont As Font
    Dim _fontArray As Array

    ''' <summary>
    ''' Setting SelectedItem can also raise SelectedIndexChanged, which draws the grid as well.
    ''' </summary>
    Public Sub Initialize(ByVal fontArray As Array)
        Me.FontArray = fontArray
        fillCombowithFonts()
        ComboBox1.SelectedItem = "Symbol"
        writeSymbols("Symbol")
    End Sub

    Public Property FontArray() As Array
        Get
            Return _fontArray
        End Get
        Set(ByVal value As Array)
            _fontArray = value
        End Set
    End Property

    Private Sub fillCombowithFonts()
        If FontArray Is Nothing Then Return

        ComboBox1.Items.Clear()
        For Each family As FontFamily In FontArray
            ComboBox1.Items.Add(family.Name)
        Next
        ComboBox1.SelectedItem = "Symbol"
    End Sub

    Private Sub writeSymbols(ByVal fontName As String)
        ' The controls are copied to an array so each label can be disposed after Clear detaches
        ' it. Resetting curSymbolBox keeps resumeState away from a disposed label.
        Dim oldControls(Panel0.Controls.Count - 1) As Control
        Panel0.Controls.CopyTo(oldControls, 0)
        Panel0.Controls.Clear()
        For Each oldControl As Control In oldControls
            oldControl.Dispose()
        Next
        curSymbolBox = Nothing
        If smallFont IsNot Nothing Then smallFont.Dispose()
        If bigFont IsNot Nothing Then bigFont.Dispose()
        smallFont = New Font(fontName, 10)
        bigFont = New Font(fontName, 20)
        Dim topCounter As Integer
        Dim leftCounter As Integer
        Dim symbolList As ArrayList
        symbolList = New ArrayList()
        Dim symbolIndex As Integer
        ' 33 skips the control codes and the space, which gives 223 labels.
        For symbolIndex = 33 To 255
            symbolList.Add(Chr(symbolIndex))
        Next
        topCounter = 0
        For Each symbol As String In symbolList
            Dim newSymbol As Label = New Label
            newSymbol.BorderStyle = BorderStyle.FixedSingle
            newSymbol.Width = 20
            newSymbol.Height = 20
            newSymbol.Left = leftCounter
            newSymbol.TextAlign = ContentAlignment.MiddleCenter
            newSymbol.AutoSize = False
            newSymbol.Top = topCounter
            newSymbol.BackColor = Color.White
            newSymbol.Font = smallFont
            newSymbol.Text = symbol
            AddHandler newSymbol.Click, AddressOf SelectEvent
            AddHandler newSymbol.DoubleClick, AddressOf Selected
            ' With Panel0 562 wide, labels sit at 0, 20, ... 540, so there are 28 per row and
            ' none reaches past the edge.
            If leftCounter + 2 * newSymbol.Width > Panel0.Width Then
                topCounter += newSymbol.Height
                leftCounter = 0
            Else
                leftCounter += newSymbol.Width
            End If
            Panel0.Controls.Add(newSymbol)

        Next
    End Sub

    Public Sub resumeState()
        Try
            If Not curSymbolBox Is Nothing Then
                With curSymbolBox
                    ' This undoes SelectEvent: a cell at (40,20) that was enlarged to (30,10)
                    ' moves back to (40,20) at size 20.
                    .Left += 10
                    .Top += 10
                    .Width = 20
                    .Height = 20
                    .Font = smallFont
                    .BackColor = Color.White
                End With

            End If

        Catch ex As Exception

        End Try
    End Sub

    Public Sub Selected(ByVal sender As Object, ByVal e As EventArgs)
        InsertText()
    End Sub

    Public Sub SelectEvent(ByVal sender As Object, ByVal e As EventArgs)
        ' The old selection must be restored before curSymbolBox is reassigned, or it would stay
        ' enlarged.
        resumeState()
        Dim curLabel As Label = CType(sender, Label)
        curSymbolBox = curLabel
        With curSymbolBox
            .BackColor = Color.LightGray
            .Width = 40
            .Height = 40
            ' Growing from 20 to 40 while moving 10 up and left keeps the label centred on its
            ' cell. BringToFront puts it above the neighbours it now overlaps.
            .Left -= 10
            .Top -= 10
            .Font = bigFont
            .BringToFront()
        End With

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Try
            ' If the rebuild fails, for example because the font cannot be created, the panel
            ' shows a message instead of the grid.
            writeSymbols(ComboBox1.SelectedItem)

        Catch ex As Exception
            Dim myText As TextBox = New TextBox
            With myText
                .Multiline = True
                .BorderStyle = BorderStyle.None
                .Width = Panel0.Width - 5
                .Height = Panel0.Height - 5
            End With
            myText.Text = "Sorry, this font is not supported.  Please select a different font."
            Panel0.Controls.Clear()
            Panel0.Controls.Add(myText)
        End Try
    End Sub

    Private Sub InsertText()

    End Sub

    Public Function GetSymbolHTML() As String
        If curSymbolBox IsNot Nothing Then
            ' Picking & in the Symbol font yields <FONT face="Symbol">&amp;</FONT>.
            Return "<FONT face=""" & HtmlEscape(curSymbolBox.Font.Name) & """>" & HtmlEscape(curSymbolBox.Text) & "</FONT>"
        Else
            Return Nothing
        End If

    End Function

    Private Function HtmlEscape(ByVal text As String) As String
        ' & is replaced first so the ampersands added by the later entities are not escaped twice.
        Return text.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;")
    End Function

End Class
End Namespace
