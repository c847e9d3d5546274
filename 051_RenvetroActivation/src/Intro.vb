' Opening chooser view that implements IChooser by handing every member to the embedded
' RadioChooser and passing on its Advance and PropertyChanged events. It also keeps the header
' label bold whenever the control's font changes.
Imports Renvetro.Wizard.Chooser
Imports Renvetro.Views

Public Class Intro
    Implements Collections.IChooser

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub Intro_FontChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        ' A font change on the control can replace the label's font, so bold is applied again each
        ' time.
        LabelHeader.Font = GetFont(LabelHeader.Font, FontStyle.Bold)
    End Sub

    Private Shared Function GetFont(ByVal Font As Font, ByVal Style As FontStyle) As Font
        Try
            ' The Font constructor throws ArgumentException when the family lacks the style; in
            ' that case the original font is returned unchanged.
            GetFont = New Font(Font, Style)
        Catch ex As ArgumentException
            GetFont = Font
        End Try
    End Function

#Region " IChooser "
    Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements Collections.IChooser.PropertyChanged
    Event Advance(ByVal sender As Object, ByVal e As System.EventArgs) Implements Collections.IChooser.Advance

    WriteOnly Property Choices() As System.Collections.IEnumerable Implements Collections.IChooser.Choices
        Set(ByVal value As System.Collections.IEnumerable)
            RadioChooser.Choices = value
            ' "Internet" matches the Key given to the Internet choice in Activator, so that option
            ' starts selected; Init runs after both Choices and Value are assigned.
            RadioChooser.Value = "Internet"
            RadioChooser.Init()
        End Set
    End Property

    Property GoodChoices() As System.Collections.Generic.IList(Of Collections.ISimpleItem) Implements Collections.IChooser.GoodChoices
        Get
            Return RadioChooser.GoodChoices
        End Get
        Set(ByVal value As System.Collections.Generic.IList(Of Collections.ISimpleItem))
            RadioChooser.GoodChoices = value
        End Set
    End Property

    Property SelectedChoice() As Collections.ISimpleItem Implements Collections.IChooser.SelectedChoice
        Get
            Return RadioChooser.SelectedChoice
        End Get
        Set(ByVal value As Collections.ISimpleItem)
            RadioChooser.SelectedChoice = value
        End Set
    End Property

    Property SelectedKey() As String Implements Collections.IChooser.SelectedKey
        Get
            Return RadioChooser.SelectedKey
        End Get
        Set(ByVal value As String)
            RadioChooser.SelectedKey = value
        End Set
    End Property

    Private Sub RadioChooser_Advance(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioChooser.Advance
        ' Raised again with the RadioChooser's original sender and arguments, not with Me.
        RaiseEvent Advance(sender, e)
    End Sub

    Private Sub RadioChooser_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles RadioChooser.PropertyChanged
        RaiseEvent PropertyChanged(sender, e)
    End Sub
#End Region
End Class
