''' <summary>
''' Lets the user view and choose the heading and subheading fonts of a SectionItem, showing each
''' font as a text description and a sample label. Assigning Item copies the item's two fonts into
''' the HeadingsFont and SubHeadingsFont properties. Their setters refresh the labels and, once Item
''' is set, write each new font back to the item. The two button handlers open the shared
''' FontDialog1 preloaded with the current font and pass an OK result through those same setters, so
''' a dialog choice reaches the item.
''' </summary>
Public Class FontsControl

    Private WithEvents _item As SectionItem
    Public Property Item() As SectionItem
        Get
            Return _item
        End Get
        Set(ByVal value As SectionItem)
            ' Clearing the field first stops the font setters below from writing the item's own
            ' fonts back into it, or into the previous item, while they load.
            _item = Nothing

            ' A Nothing value leaves the displayed fonts as they were.
            If Not value Is Nothing Then
                HeadingsFont = value.HeadingsFont.Font
                SubHeadingsFont = value.SubHeadingsFont.Font
            End If

            _item = value
        End Set
    End Property

    Private _headingsFont As Font
    Public Property HeadingsFont() As Font
        Get
            Return _headingsFont
        End Get
        Set(ByVal value As Font)
            _headingsFont = value

            ' A Nothing font is stored but leaves the labels and the item untouched.
            If Not value Is Nothing Then
                uxHeadingDescription.Text = GetFontDescription(value)
                uxHeadingExample.Font = value

                If Not Item Is Nothing Then
                    Item.HeadingsFont.Font = value
                End If
            End If
        End Set
    End Property

    Private _subHeadingsFont As Font
    Public Property SubHeadingsFont() As Font
        Get
            Return _subHeadingsFont
        End Get
        Set(ByVal value As Font)
            _subHeadingsFont = value

            If Not value Is Nothing Then
                uxSubHeadingDescription.Text = GetFontDescription(value)
                uxSubHeadingExample.Font = value

                If Not Item Is Nothing Then
                    Item.SubHeadingsFont.Font = value
                End If
            End If
        End Set
    End Property

    Private Function GetFontDescription(ByVal fontItem As Font) As String
        Dim sResult As String = fontItem.Name

        'bold and italic 
        If fontItem.Bold And fontItem.Italic Then
            sResult += ", Bold and Italic"
        ElseIf fontItem.Bold Then
            sResult += ", Bold"
        ElseIf fontItem.Italic Then
            sResult += ", Italic"
        Else
            sResult += ", Normal"
        End If

        ' For a bold 12-point Arial the result is "Arial, Bold, 12".
        sResult += ", " + fontItem.Size.ToString()

        Return sResult
    End Function

    Private Sub uxHeadingFontDialog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxHeadingFontDialog.Click
        With FontDialog1
            .MinSize = 6
            .MaxSize = 36
            .ShowColor = False
            .ShowEffects = False
            ' Any exception while setting or showing the dialog is swallowed, and the heading font
            ' stays unchanged.
            Try
                .Font = HeadingsFont

                If (.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                    HeadingsFont = .Font
                End If
            Catch ex As Exception
                Return
            End Try
        End With
    End Sub


    Private Sub usSubHeadingFontDialog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles usSubHeadingFontDialog.Click
        With FontDialog1
            .MinSize = 6
            .MaxSize = 36
            .ShowColor = False
            .ShowEffects = False
            ' As above, a failure leaves the subheading font unchanged.
            Try
                .Font = SubHeadingsFont

                If (.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                    SubHeadingsFont = .Font
                End If
            Catch ex As Exception
                Return
            End Try
        End With
    End Sub
End Class
