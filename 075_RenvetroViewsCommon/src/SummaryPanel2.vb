Imports Renvetro.Wizard
Imports Renvetro.Views
Imports Renvetro.Events

Partial Public Class SummaryPanel2
    Implements Wizard.IWizardHost, INavigator

    Public Event Navigating As NavigateDelegate Implements IWizardHost.Navigating

    ''' <summary>
    ''' A collection of wizard views and items, and parents. 
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden), _
    System.ComponentModel.Browsable(False)> _
    Public Property Wizard() As IWizardSteps
        Get
            ' The steps live only in the inner ListWizard; this panel keeps no copy.
            Return ListWizard.Wizard
        End Get
        Set(ByVal value As IWizardSteps)
            ListWizard.Wizard = value
        End Set
    End Property

    ''' <summary>
    ''' Gets and sets the heading for the current step in the wizard. One is provided 
    ''' automatically by looking up the step name in the resource and getting 
    ''' the "Heading" property. Othherwise a generic formatted heading is supplied, based on 
    ''' the step name. 
    ''' </summary>
    Public Property StepHeading() As String
        Get
            Return ListWizard.StepHeading
        End Get
        Set(ByVal value As String)
            ListWizard.StepHeading = value
        End Set
    End Property

    ''' <summary>
    ''' The title is the label under the image, not the group box caption; ListTitle sets that
    ''' caption.
    ''' </summary>
    Public Property Title() As String
        Get
            Return SettingLabel.Text
        End Get
        Set(ByVal value As String)
            SettingLabel.Text = value
        End Set
    End Property

    ''' <summary>
    ''' To get and set the view instructions. These take the form of a html string which
    ''' may be special sub-set of html, in the "HtmlContent" namespace. Or it may be 
    ''' plain string. The string is parsed as Html in either case. Regular HTML output
    ''' is mainly for debug.
    ''' </summary>
    Public Property Instructions() As String
        Get
            Return DescriptionHtml.Html
        End Get
        Set(ByVal value As String)
            DescriptionHtml.Html = value
        End Set
    End Property


    ''' <summary>
    ''' To get or set the optional image associated with the view. This is 
    ''' to be displayed at the top of the view, in the "Instructions" box.
    ''' </summary>
    Public Property Image() As Image
        Get
            Return ImageBox.Image
        End Get
        Set(ByVal value As Image)
            ImageBox.Image = value
        End Set
    End Property

    Public Property ListTitle() As String
        Get
            Return Me.ViewGroup.Text
        End Get
        Set(ByVal value As String)
            Me.ViewGroup.Text = value
        End Set
    End Property

    Public Function GoBack() As Boolean Implements Wizard.IWizardHost.GoBack
        Return ListWizard.GoBack()
    End Function

    Public Function GoNext() As Boolean Implements Wizard.IWizardHost.GoNext
        Return ListWizard.GoNext()
    End Function


    Public Property Navigator() As Wizard.IWizardNavigator Implements Wizard.IWizardHost.Navigator
        Get
            Return ListWizard.Navigator
        End Get
        Set(ByVal value As Wizard.IWizardNavigator)
            ListWizard.Navigator = value
        End Set
    End Property

    ''' <summary>
    ''' This is re-raised with this panel as sender, while Navigating and RemoveView pass the
    ''' wizard's sender through.
    ''' </summary>
    Private Sub ListWizard_Navigate(ByVal Sender As Object, ByVal EventArgs As NavigationEventArgs) Handles ListWizard.Navigate

        RaiseEvent Navigate(Me, EventArgs)

    End Sub


    Public Event Navigate As NavigateDelegate Implements INavigator.Navigate
    Private Sub ListWizard_Navigating(ByVal Sender As Object, ByVal EventArgs As NavigationEventArgs) Handles ListWizard.Navigating
        RaiseEvent Navigating(Sender, EventArgs)
    End Sub
    Public Event RemoveView(ByVal sender As Object, ByVal View As Object) Implements Wizard.IWizardHost.RemoveView


    Private Sub ListWizard_RemoveView(ByVal sender As Object, ByVal View As Object) Handles ListWizard.RemoveView
        RaiseEvent RemoveView(sender, View)
    End Sub


    Public Sub Predispose() Implements Wizard.IWizardHost.Predispose
        Me.ListWizard.Predispose()
    End Sub

    ''' <summary>
    ''' Layout is suspended while the fonts change. RefreshSize runs only after ResumeLayout, so it
    ''' reads the new sizes.
    ''' </summary>
    Private Sub SummaryPanel_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged

        Me.SuspendLayout()

        ' Propagate the font down
        Me.ListWizard.Font = Me.Font
        Me.ListWizard.WizardOutline.ForcePreferredSize()

        ' Headings use the panel font plus 6 in the font's own unit, e.g. 9 becomes 15.
        Me.ViewGroup.Font = GetFont(Me.Font, 6)
        Me.SettingLabel.Font = GetFont(Me.Font, 6)
        Me.ResumeLayout()

        RefreshSize()

    End Sub

    ''' <summary>
    ''' A Regular style the family cannot render throws ArgumentException. The retry keeps the
    ''' source font's style and applies the same size offset.
    ''' </summary>
    Private Shared Function GetFont(ByVal Font As Font, ByVal SizeOffset As Integer, _
        Optional ByVal Style As System.Drawing.FontStyle = FontStyle.Regular) As Font
        Try
            Return New Font(Font.FontFamily, Font.Size + SizeOffset, Style)
        Catch ex As ArgumentException
            Return New Font(Font.FontFamily, Font.Size + SizeOffset, Font.Style)
        End Try

    End Function

    Private Sub ListWizard_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListWizard.SizeChanged
        RefreshSize()
    End Sub

    Private Sub ImageBox_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImageBox.SizeChanged
        RefreshSize()
    End Sub

    Private Sub SettingLabel_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingLabel.SizeChanged
        RefreshSize()
    End Sub

    Private _DescriptionHtmlBottom As Integer
    Private _ViewGroupBottom As Integer
    Private _ListWizardBottom As Integer
    ''' <summary>
    ''' Lays out the left column top to bottom: the label sits 3 pixels below the image and the
    ''' instructions 3 pixels below the label. The group box then follows the wizard's height, and
    ''' the whole panel follows whichever column is taller. The cached bottoms mean sizes are only
    ''' set when something actually moved, so repeated SizeChanged calls settle instead of resizing
    ''' again.
    ''' </summary>
    Private Sub RefreshSize()

        ' This overrides the designer's left of 10.
        DescriptionHtml.Left = 7
        SettingLabel.Top = ImageBox.Bottom + 3
        DescriptionHtml.Top = SettingLabel.Bottom + 3

        If _ListWizardBottom <> ListWizard.Bottom Then
            ' Resize the group box.
            _ListWizardBottom = ListWizard.Bottom
            ' Height is the wizard bottom plus 6 for the frame. The group box's MaximumSize clamps
            ' this at 550, so a taller wizard is cut off rather than growing the box.
            ViewGroup.Height = _ListWizard.Bottom + 6
        End If

        If (_ViewGroupBottom <> ViewGroup.Bottom) OrElse _
            (_DescriptionHtmlBottom <> DescriptionHtml.Bottom) Then

            ' It has!
            ' Resize the whole panel. 
            _DescriptionHtmlBottom = DescriptionHtml.Bottom
            _ViewGroupBottom = ViewGroup.Bottom
            ' Width is always the group's left edge plus its fixed 540 minimum, e.g. 192 + 540 =
            ' 732. Height is the lower of the two column bottoms plus 3.
            Dim NewSize As New Size(ViewGroup.Left + ViewGroup.MinimumSize.Width, Math.Max(DescriptionHtml.Bottom, ViewGroup.Bottom) + 3)
            Me.Size = NewSize
            ' The scroll minimum is kept equal to the panel size.
            Me.AutoScrollMinSize = NewSize
        End If

    End Sub

End Class
