' Startup dialog that offers four ways to begin: a new document from a template, a recently used
' file, a file picked through a file dialog, or a sample supplied by a handler of the OpenSample
' event. The caller assigns Templates, Mru and HelpResources before calling Go, and each
' assignment fills its panel with link controls. Go shows the form modally. A link handler stores
' StartupChoice together with ChosenTemplate (new document) or ExistingDocument (open or sample),
' then closes with OK. On load the form takes a font based on the system icon title font, and
' FontChanged gives the headings bold variants of it.
Imports System.Drawing
Imports System.Windows.Forms
Imports Renvetro.GUI

Public Class StartDocumentNoSamples
    Implements IStartup

    ''' <summary>
    ''' Link for one template, keeping the template object so the click handler can read it back
    ''' from the sender.
    ''' </summary>
    Public Class TemplateLink
        Inherits LinkLabel
        Public Template As Template

        Public Sub New(ByVal Template As Template)
            Me.Template = Template
            Me.ImageAlign = ContentAlignment.MiddleLeft
            Me.TextAlign = ContentAlignment.MiddleLeft
            Me.AutoSize = True
            Dim p As Padding = Me.Padding
            ' The 22-pixel left padding keeps the text clear of the left-aligned 16-pixel icon
            ' that ShowTemplates assigns, leaving a 6-pixel gap.
            p.Left = 22
            p.Bottom = 3
            Me.Padding = p
            Me.AutoEllipsis = True
            Me.Text = Template.Name
        End Sub

    End Class

    ''' <summary>
    ''' Link for one recent file: it shows only the name part, for example "report.doc" for
    ''' "C:\Work\report.doc", and keeps the full path in Filename for the click handler.
    ''' </summary>
    Public Class MRULink
        Inherits LinkLabel
        Public Filename As String
        Public Sub New(ByVal Filename As String)
            Me.Filename = Filename
            Me.Text = My.Computer.FileSystem.GetName(Filename)
            AutoEllipsis = True
        End Sub

    End Class

    Event OpenSample As IStartup.OpenSampleEventHandler Implements IStartup.OpenSample

    Dim _StartupChoice As EnumStartupChoice
    Dim _ChosenTemplate As Template
    Dim _ExistingDocument As String
    Dim _Mru As FileMRUList
    Dim _Templates As IList(Of Template)
    Dim _HelpResources As HelpResources

    ''' <summary>
    ''' Returns True only when the dialog closed with OK, which the link handlers set after
    ''' recording a choice; closing the window any other way gives False.
    ''' </summary>
    Public Function Go(ByVal Parent As Object) As Boolean Implements IStartup.Go
        Return ShowDialog(Parent) = DialogResult.OK
    End Function

    ''' <summary>
    ''' Filter and DefaultExtension go straight to the OpenFileDialog that the "more" link opens.
    ''' </summary>
    Public Property Filter As String Implements IStartup.Filter
        Set(value As String)
            OpenFileDialog.Filter = value
        End Set
        Get
            Return OpenFileDialog.Filter
        End Get
    End Property

    Public Property DefaultExtension As String Implements IStartup.DefaultExtension
        Set(value As String)
            OpenFileDialog.DefaultExt = value
        End Set
        Get
            Return OpenFileDialog.DefaultExt
        End Get
    End Property

    Public Property Image As Image Implements IStartup.Image
        Get
            Return ProductLogo.Image
        End Get
        Set(value As Image)
            ProductLogo.Image = value
        End Set
    End Property

    ''' <summary>
    ''' The setter calls GetStack on the value at once, so it needs a non-null list.
    ''' </summary>
    Public Property Mru As FileMRUList Implements IStartup.Mru
        Get
            Return _Mru
        End Get
        Set(value As FileMRUList)
            _Mru = value
            PanelExisting.SuspendLayout()
            Dim count As Integer = 0

            For Each Filename As String In _Mru.GetStack("")
                count += 1
                Dim l As New MRULink(Filename)
                l.Width = PanelExisting.Width
                AddHandler l.LinkClicked, AddressOf MRU_LinkClicked
                PanelExisting.Controls.Add(l)
                ' Caps the list at six links. With ten entries in the stack, six links are added
                ' and the rest are reachable only through LinkMore.
                If count = 6 Then Exit For
            Next
            ' LinkMore is added after the recent-file links, so it comes last in the panel's
            ' control order.
            PanelExisting.Controls.Add(LinkMore)
            PanelExisting.ResumeLayout()
        End Set
    End Property

    Public Property Templates As IList(Of Template) Implements IStartup.Templates
        Get
            Return _Templates
        End Get
        Set(value As IList(Of Template))
            _Templates = value
            ShowTemplates()
        End Set
    End Property

    Private Sub ShowTemplates()
        PanelTemplates.SuspendLayout()
        Dim count As Integer = 0
        ' The loop stops at six templates, the same limit as the recent-file list. Templates must
        ' be non-null.
        For Each Template As Template In _Templates
            count += 1
            Dim l As New TemplateLink(Template)
            ToolTip.SetToolTip(l, Template.Description)
            ' Each link gets a 16x16 bitmap copied from the form's own icon. The temporary Icon is
            ' disposed, and the bitmap stays with the link.
            Using ico As New Drawing.Icon(Icon, 16, 16)
                l.Image = ico.ToBitmap()
            End Using
            l.Width = PanelTemplates.Width
            AddHandler l.LinkClicked, AddressOf Me.OnNewTemplate
            PanelTemplates.Controls.Add(l)
            If (count = 6) Then Exit For
        Next
        PanelTemplates.ResumeLayout()
    End Sub

    Public Property HelpResources As HelpResources Implements IStartup.HelpResources
        Set(value As HelpResources)
            _HelpResources = value
            HelpResourcesPanel.SuspendLayout()
            ' No limit here: every resource gets a white link.
            For Each Resource As HelpResource In _HelpResources
                Dim Link As New HelpLinkAdapter(Resource)
                Link.LinkColor = Color.White
                HelpResourcesPanel.Controls.Add(Link)
            Next
            HelpResourcesPanel.ResumeLayout()
        End Set
        Get
            Return _HelpResources
        End Get
    End Property

    Public Sub OnNewTemplate(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        StartupChoice = EnumStartupChoice.NewDocument
        ChosenTemplate = DirectCast(sender, TemplateLink).Template
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub MRU_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        StartupChoice = EnumStartupChoice.OpenDocument
        ExistingDocument = DirectCast(sender, MRULink).Filename
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub LinkMore_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkMore.LinkClicked
        If OpenFileDialog.ShowDialog() = DialogResult.OK Then
            StartupChoice = EnumStartupChoice.OpenDocument
            ExistingDocument = OpenFileDialog.FileName
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Runs whenever the form font is set, including in Load. With a 10pt form font, the help
    ''' heading becomes 10pt bold and the two other headings become 12pt bold.
    ''' </summary>
    Private Sub StartDocument_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        LabelHelpResources.Font = GetFont(Font, FontStyle.Bold)
        LabelNew.Font = GetFont(Font, 2, FontStyle.Bold)
        LabelExisting.Font = GetFont(Font, 2, FontStyle.Bold)
    End Sub

    ''' <summary>
    ''' Applies a style at the same size. If the family cannot take that style, Font raises
    ''' ArgumentException and the base font is returned unchanged.
    ''' </summary>
    Private Shared Function GetFont(ByVal Font As Font, ByVal Style As FontStyle) As Font
        Try
            Return New Font(Font, Style)
        Catch ArgumentException As ArgumentException
            Return Font
        End Try
    End Function

    ''' <summary>
    ''' Handlers of OpenSample may fill Filename or set Cancel. Only an uncancelled request is
    ''' recorded as OpenSample, with its filename stored in ExistingDocument.
    ''' </summary>
    Private Sub LinkSamples_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

        Dim ea As New OpenSampleEventArgs
        RaiseEvent OpenSample(Me, ea)
        If Not ea.Cancel Then
            ExistingDocument = ea.Filename
            StartupChoice = EnumStartupChoice.OpenSample
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    Public Property ChosenTemplate As Template Implements IStartup.ChosenTemplate
        Get
            Return _ChosenTemplate
        End Get
        Set(value As Template)
            _ChosenTemplate = value
        End Set
    End Property

    Public Property ExistingDocument As String Implements IStartup.ExistingDocument
        Get
            Return _ExistingDocument
        End Get
        Set(value As String)
            _ExistingDocument = value
        End Set
    End Property

    Public Property StartupChoice As EnumStartupChoice Implements IStartup.StartupChoice
        Get
            Return _StartupChoice
        End Get
        Set(value As EnumStartupChoice)
            _StartupChoice = value
        End Set
    End Property

    Private Sub StartDocument_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The integer argument picks the size-offset overload with the default Regular style. A
        ' 9pt icon title font gives a 10pt form font, which then triggers FontChanged.
        Font = GetFont(SystemFonts.IconTitleFont, 1)
    End Sub

    ''' <summary>
    ''' Adds SizeOffset points and tries the requested style. If the family rejects it, the base
    ''' font's own style is kept at the new size.
    ''' </summary>
    Private Shared Function GetFont(ByVal Font As Font, ByVal SizeOffset As Integer, Optional ByVal Style As FontStyle = FontStyle.Regular) As Font
        Try
            Return New Font(Font.FontFamily, Font.Size + SizeOffset, Style)
        Catch ex As ArgumentException
            Return New Font(Font.FontFamily, Font.Size + SizeOffset, Font.Style)
        End Try
    End Function

    Public Property Text_New As String Implements IStartup.Text_New
        Get
            Return LabelNew.Text
        End Get
        Set(value As String)
            LabelNew.Text = value
        End Set
    End Property

    Public Property Text_Existing As String Implements IStartup.Text_Existing
        Get
            Return LabelExisting.Text
        End Get
        Set(value As String)
            LabelExisting.Text = value
        End Set
    End Property

End Class
