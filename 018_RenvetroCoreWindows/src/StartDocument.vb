' Startup dialog that lets the user begin with a new document from a template, a recent file, a
' file picked in an open-file dialog, or a sample. Callers set the IStartup properties first.
' Setting Mru, Templates and HelpResources builds link controls at once, and each setter appends
' links to its panel. Go then shows the form modally. Every choice handler records StartupChoice
' plus either ChosenTemplate or ExistingDocument, sets DialogResult to OK and closes, so Go
' returns True only after one of those handlers ran. On Load the form font is derived from the
' system icon-title font, which in turn resizes the headings through FontChanged.
Imports System.ComponentModel
Imports Renvetro.Core.AppResources
Imports System.Drawing.Drawing2D
Imports Renvetro.Core
Public Class StartDocument
    Inherits Form
    Implements IStartup
    Public Event OpenSample(ByVal sender As Object, ByVal e As OpenSampleEventArgs) Implements IStartup.OpenSample
    Public Class TemplateLink
        Inherits LinkLabel
        ''' <summary>
        ''' Read back by OnNewTemplate to report which template the clicked link stands for.
        ''' </summary>
        Public Template As Template
        Public Sub New(ByVal Template As Template)
            Me.Template = Template
            Me.ImageAlign = ContentAlignment.MiddleLeft
            Me.TextAlign = ContentAlignment.MiddleLeft
            Me.AutoSize = True
            ' Padding is a structure, so it is copied, changed and assigned back; the 22-pixel
            ' left padding leaves room for the 16-pixel icon that ShowTemplates draws at the left.
            Dim NewPadding As Padding = Me.Padding
            NewPadding.Left = 22
            NewPadding.Bottom = 3
            Me.Padding = NewPadding
            Me.AutoEllipsis = True
            Text = Template.Name
        End Sub
    End Class
    Public Class MRULink
        Inherits LinkLabel
        ''' <summary>
        ''' Keeps the full path for MRU_LinkClicked, while the link text shows only the file name
        ''' part.
        ''' </summary>
        Public Filename As String
        Public Sub New(ByVal Filename As String)
            Me.Filename = Filename
            Text = My.Computer.FileSystem.GetName(Filename)
            Me.AutoEllipsis = True
        End Sub

    End Class
    Private _StartupChoice As EnumStartupChoice
    Private _ChosenTemplate As Template
    Private _ExistingDocument As String
    Private _Mru As FileMRUList
    Private _Templates As System.Collections.Generic.IList(Of Template)


    Private _HelpResources As HelpResources

    ''' <summary>
    ''' Closing the window without a choice leaves DialogResult other than OK, so Go returns False.
    ''' </summary>
    Public Overloads Function Go(ByVal Parent As Object) As Boolean Implements IStartup.Go
        Return ShowDialog(Parent) = System.Windows.Forms.DialogResult.OK
    End Function
    ''' <summary>
    ''' Filter and DefaultExtension only configure OpenFileDialog, which LinkMore_LinkClicked shows.
    ''' </summary>
    Public Property Filter() As String Implements IStartup.Filter
        Get
            Return OpenFileDialog.Filter
        End Get
        Set(ByVal value As String)
            OpenFileDialog.Filter = value
        End Set
    End Property
    Public Property DefaultExtension() As String Implements IStartup.DefaultExtension
        Get
            Return OpenFileDialog.DefaultExt
        End Get
        Set(ByVal value As String)
            OpenFileDialog.DefaultExt = value
        End Set
    End Property
    Public Property Image() As System.Drawing.Image Implements IStartup.Image
        Get
            Return ProductLogo.Image
        End Get
        Set(ByVal value As System.Drawing.Image)
            ProductLogo.Image = value
        End Set
    End Property
    Public Property Mru() As FileMRUList Implements IStartup.Mru
        Get
            Return _Mru
        End Get
        Set(ByVal value As FileMRUList)
            _Mru = value
            ' Layout is suspended so adding several links causes one layout pass instead of one
            ' per link.
            PanelExisting.SuspendLayout()
            Dim Count As Int32 = 0
            ' Links follow the order GetStack yields; Count is raised before the check, so the
            ' sixth link is still added before the loop exits, giving at most six.
            For Each Item As String In _Mru.GetStack("")
                Count += 1
                Dim Link As New MRULink(Item)
                ' Matching the panel width gives AutoEllipsis a fixed width to truncate long file
                ' names against.
                Link.Width = PanelExisting.Width
                AddHandler Link.LinkClicked, AddressOf MRU_LinkClicked
                PanelExisting.Controls.Add(Link)
                If Count = 6 Then Exit For
            Next
            ' LinkMore is added after the recent-file links so it follows them in the panel.
            PanelExisting.Controls.Add(LinkMore)
            PanelExisting.ResumeLayout()
        End Set
    End Property
    Public Property Templates() As System.Collections.Generic.IList(Of Template) Implements IStartup.Templates
        Get
            Return _Templates
        End Get
        Set(ByVal value As System.Collections.Generic.IList(Of Template))
            _Templates = value
            ShowTemplates()
        End Set
    End Property
    ''' <summary>
    ''' Shows at most six templates in list order; with ten templates only the first six get links.
    ''' </summary>
    Private Sub ShowTemplates()
        PanelTemplates.SuspendLayout()
        Dim Number As Int32 = 0
        For Each Template In _Templates
            Number += 1
            Dim Link As New TemplateLink(Template)
            ToolTip.SetToolTip(Link, Template.Description)
            ' Each link gets its own 16x16 bitmap made from the form icon; the bitmap remains
            ' after the temporary Icon is disposed.
            Using Icon As New Icon(Me.Icon, 16, 16)
                Link.Image = Icon.ToBitmap
            End Using
            Link.Width = PanelTemplates.Width
            AddHandler Link.LinkClicked, AddressOf OnNewTemplate
            PanelTemplates.Controls.Add(Link)
            If Number = 6 Then Exit For
        Next
        PanelTemplates.ResumeLayout()
    End Sub
    Public Property HelpResources() As HelpResources Implements IStartup.HelpResources
        Get
            Return _HelpResources
        End Get
        Set(ByVal value As HelpResources)
            _HelpResources = value
            HelpResourcesPanel.SuspendLayout()
            For Each HelpResource As HelpResource In _HelpResources
                ' Help links use white text; they get no click handler here, so they do not close
                ' the dialog.
                Dim Link As New HelpLinkAdapter(HelpResource)
                Link.LinkColor = Color.White
                HelpResourcesPanel.Controls.Add(Link)
            Next
            HelpResourcesPanel.ResumeLayout()
        End Set
    End Property
    ''' <summary>
    ''' Handles clicks from every TemplateLink; sender must be a TemplateLink, or the cast throws.
    ''' </summary>
    Public Sub OnNewTemplate(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
        StartupChoice = EnumStartupChoice.NewDocument
        ChosenTemplate = CType(sender, TemplateLink).Template
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub MRU_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        StartupChoice = EnumStartupChoice.ExistingDocument
        ExistingDocument = CType(sender, MRULink).Filename
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()

    End Sub

    Private Sub LinkMore_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkMore.LinkClicked
        ' Only a confirmed file choice closes the start dialog; cancelling the open-file dialog
        ' leaves it open.
        If OpenFileDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            StartupChoice = EnumStartupChoice.ExistingDocument
            ExistingDocument = OpenFileDialog.FileName
            DialogResult = System.Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    ''' <summary>
    ''' The help heading gets the current size in bold, and the other three headings are two points
    ''' larger and bold; with a 10-point form font they become 12-point bold.
    ''' </summary>
    Private Sub StartDocument_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged
        LabelHelpResources.Font = GetFont(Font, FontStyle.Bold)
        LabelNew.Font = GetFont(Font, 2, FontStyle.Bold)
        LabelExisting.Font = GetFont(Font, 2, FontStyle.Bold)
        LabelSamples.Font = GetFont(Font, 2, FontStyle.Bold)
    End Sub
    ''' <summary>
    ''' The Font constructor throws ArgumentException when the family lacks the requested style, in
    ''' which case the unchanged font is returned.
    ''' </summary>
    Private Shared Function GetFont(ByVal Font As Drawing.Font, ByVal Style As Drawing.FontStyle) As Drawing.Font
        Try
            Return New Drawing.Font(Font, Style)
        Catch ex As ArgumentException
            Return Font
        End Try
    End Function

    Private Sub LinkSamples_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkSamples.LinkClicked
        ' Subscribers may fill Filename or set Cancel; only when Cancel stays False is the
        ' sample's file name stored in ExistingDocument and the dialog closed.
        Dim Args As New OpenSampleEventArgs
        RaiseEvent OpenSample(Me, Args)
        If Not Args.Cancel Then
            ExistingDocument = Args.Filename
            StartupChoice = EnumStartupChoice.OpenSample
            DialogResult = System.Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    Public Property ChosenTemplate() As Template Implements IStartup.ChosenTemplate
        Get
            Return _ChosenTemplate
        End Get
        Set(ByVal value As Template)
            _ChosenTemplate = value
        End Set
    End Property
    Public Property ExistingDocument() As String Implements IStartup.ExistingDocument
        Get
            Return _ExistingDocument
        End Get
        Set(ByVal value As String)
            _ExistingDocument = value
        End Set
    End Property
    Public Property StartupChoice() As EnumStartupChoice Implements IStartup.StartupChoice
        Get
            Return _StartupChoice
        End Get
        Set(ByVal value As EnumStartupChoice)
            _StartupChoice = value
        End Set
    End Property

    Private Sub StartDocument_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Uses the system icon-title font one point larger; assigning Font raises FontChanged, so
        ' with a 9-point system font the form becomes 10-point and the headings 12-point bold.
        Font = GetFont(Drawing.SystemFonts.IconTitleFont, 1)
    End Sub
    ''' <summary>
    ''' If the requested style is unavailable, the second attempt keeps the source font's own style
    ''' but still applies the size offset.
    ''' </summary>
    Private Shared Function GetFont(ByVal Font As Drawing.Font, ByVal SizeOffset As Int32, Optional ByVal Style As Drawing.FontStyle = Drawing.FontStyle.Regular) As Drawing.Font
        Try
            Return New Drawing.Font(Font.FontFamily, Font.Size + SizeOffset, Style)
        Catch ex As ArgumentException
            Return New Drawing.Font(Font.FontFamily, Font.Size + SizeOffset, Font.Style)
        End Try
    End Function
    Public Property Text_New() As String Implements IStartup.Text_New
        Get
            Return LabelNew.Text
        End Get
        Set(ByVal value As String)
            LabelNew.Text = value
        End Set
    End Property

    Public Property Text_Existing() As String Implements IStartup.Text_Existing
        Get
            Return LabelExisting.Text
        End Get
        Set(ByVal value As String)
            LabelExisting.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike Text_New and Text_Existing, this caption and the samples description are not part of
    ''' IStartup, so only callers holding a StartDocument can set them.
    ''' </summary>
    Public Property Text_Samples() As String
        Get
            Return LabelSamples.Text
        End Get
        Set(ByVal value As String)
            LabelSamples.Text = value
        End Set
    End Property

    Public Property Text_SamplesDescription() As String
        Get
            Return LabelSamplesDescription.Text
        End Get
        Set(ByVal value As String)
            LabelSamplesDescription.Text = value
        End Set
    End Property
End Class
