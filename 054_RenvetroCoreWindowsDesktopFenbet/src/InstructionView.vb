' A user control that shows HTML instructions on one tab and a pageable list of HTML examples on
' another, and reports user actions to its host through three events. Assigning ExamplesContent
' resets paging to the first example and shows or hides the examples toolbar and sample panel.
' LoadExample then keeps the shown example, the sample link and the Next/Previous buttons in step
' with ExampleIndex. The tab strip appears only when examples are allowed and the toggle is
' expanded, so both AllowExamples and the toggle handler recompute it. Font changes are copied to
' the toggle and tab strip at the system icon-title size.
Imports Renvetro.HtmlContent
Public Class InstructionView
    ''' <summary>
    ''' Event data for PasteExample; ExampleContent holds the current example's processed HTML, not
    ''' its raw content.
    ''' </summary>
    Public Class PasteExampleEventArgs
        Inherits EventArgs
        Public ExampleContent As String
        Sub New(ByVal ExampleContent As String)
            Me.ExampleContent = ExampleContent
        End Sub
    End Class
    Public Class LoadSampleEventArgs
        Inherits EventArgs
        Public SampleKey As String
        Sub New(ByVal SampleKey As String)
            Me.SampleKey = SampleKey
        End Sub
    End Class
    Public Delegate Sub LoadSampleEventHandler(ByVal sender As Object, ByVal e As LoadSampleEventArgs)
    Public Event LoadSample As LoadSampleEventHandler
    Public Delegate Sub ToggleDisplayEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ToggleDisplay As ToggleDisplayEventHandler
    Public Delegate Sub PasteExampleEventHandler(ByVal sender As Object, ByVal e As PasteExampleEventArgs)
    Public Event PasteExample As PasteExampleEventHandler
    ''' <summary>
    ''' Zero-based position in _examplesContent, set only through LoadExample and the
    ''' ExamplesContent setter; the sample-link handler indexes with it, so it must point at a real
    ''' entry while examples exist.
    ''' </summary>
    Private ExampleIndex As Integer = 0
    Public Sub New()
        InitializeComponent()
        TabStrip1.ColorScheme.TabItemSelectedBackgroundColorBlend.Clear()
        ' The control always starts on the first tab.
        TabStrip1.SelectedTab = TabStrip1.Tabs(0)
    End Sub
#Region "Paste"
    Property PopupEntries() As PopupEntries
        Set(ByVal value As PopupEntries)
            InstructionsPanel.PopupEntries = value
        End Set
        Get
            Return InstructionsPanel.PopupEntries
        End Get
    End Property
    Private _AllowPaste As Boolean = True
    Property AllowPaste() As Boolean
        Get
            Return _AllowPaste
        End Get
        Set(ByVal value As Boolean)
            _AllowPaste = value
            ' Hiding the button also stops PasteExample from being raised, since its click handler
            ' is the only place that raises it.
            ToolStripButtonPaste.Visible = _AllowPaste
        End Set
    End Property
#End Region
#Region "Examples"
    Private _examplesContent As Examples
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Property ExamplesContent() As Examples
        Get
            Return _examplesContent
        End Get
        Set(ByVal value As Examples)
            _examplesContent = value
            ' Resetting to zero keeps a new, possibly shorter list from being read past its end.
            ExampleIndex = 0
            ' A Nothing or empty list hides the toolbar and sample panel, forces the instructions
            ' tab, and through AllowExamples hides the tab strip as well.
            If _examplesContent Is Nothing OrElse _examplesContent.Count = 0 Then
                ToolStrip1.Visible = False
                SamplePanel.Visible = False
                TabStrip1.SelectedTab = TabItemInstructions
                AllowExamples = False
            Else
                ToolStrip1.Visible = True
                SamplePanel.Visible = True
                AllowExamples = True
                LoadExample(ExampleIndex)
                ToolStripButtonPaste.Enabled = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Index must lie in 0 to Count-1. With Count = 3 and Index = 2, Next is disabled (2 &lt; 2 is
    ''' false) and Previous is enabled, so the button handlers can never step outside the list.
    ''' </summary>
    Private Sub LoadExample(ByVal Index As Integer)
        ExampleIndex = Index
        With _examplesContent(Index)
            ' When an example has no sample title, the link panel is hidden, so LoadSample cannot
            ' be raised for that example.
            If String.IsNullOrEmpty(.SampleTitle) Then
                SamplePanel.Visible = False
                SampleLink.Text = String.Empty
            Else
                SamplePanel.Visible = True
                SampleLink.Text = .SampleTitle & " sample"
            End If
            ExamplesHtmlView.HtmlContent = .Content
        End With
        ToolStripButtonNext.Enabled = _
            Index < _examplesContent.Count - 1
        ToolStripButtonPrevious.Enabled = _
            Index > 0
    End Sub
#End Region
#Region "Instructions"
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Property InstructionsContent() As Renvetro.HtmlContent.HtmlContent
        Set(ByVal value As Renvetro.HtmlContent.HtmlContent)
            InstructionsPanel.HtmlContent = value
        End Set
        Get
            Return InstructionsPanel.HtmlContent
        End Get
    End Property

    Property ReadonlyInstructions() As Boolean
        Set(ByVal value As Boolean)
            InstructionsPanel.IsReadonly = value
        End Set
        Get
            Return InstructionsPanel.IsReadonly
        End Get
    End Property
#End Region
    Private _AllowExamples As Boolean = True
    Property AllowExamples() As Boolean
        Get
            Return _AllowExamples
        End Get
        Set(ByVal value As Boolean)
            _AllowExamples = value
            ' The tab strip needs both flags; ShowToggle_ExpandedChanged applies the same rule
            ' when the toggle changes.
            TabStrip1.Visible = _AllowExamples AndAlso ShowToggle.Expanded
        End Set
    End Property
    Private Sub InstructionView_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged

        ' Only the control's font family is kept; the size is fixed to the system icon-title size
        ' whatever size the control's font has.
        ShowToggle.Font = GetFont(Font, SystemFonts.IconTitleFont.Size)
        TabStrip1.Font = GetFont(Font, SystemFonts.IconTitleFont.Size)

    End Sub
    Private Shared Function GetFont( _
        ByVal Font As Font, _
        ByVal AbsoluteSize As Single, _
        Optional ByVal Style As FontStyle = FontStyle.Regular _
        ) As Font
        ' The Font constructor throws ArgumentException when the family does not support the
        ' requested style, so the second attempt reuses the source font's own style.
        Try
            Return New Drawing.Font(Font.FontFamily, AbsoluteSize, Style)
        Catch ex As ArgumentException
            Return New Drawing.Font(Font.FontFamily, AbsoluteSize, Font.Style)
        End Try
    End Function
    Private Sub InstructionView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The minimum width spans from the tab strip's left edge to the toggle's right edge, and
        ' the minimum height is Panel1's height.
        MinimumSize = New Size(ShowToggle.Right - TabStrip1.Left, Panel1.Size.Height)
    End Sub

    Private Sub ShowToggle_ExpandedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowToggle.ExpandedChanged

        TabStrip1.Visible = ShowToggle.Expanded AndAlso _AllowExamples
        ' Hosts are told after the tab strip visibility has already been updated.
        RaiseEvent ToggleDisplay(Me, EventArgs.Empty)
    End Sub
    Property DisplayContents() As Boolean
        Get
            Return ShowToggle.Expanded
        End Get
        Set(ByVal value As Boolean)
            If ShowToggle.Expanded <> value Then
                ShowToggle.Expanded = value
            End If
        End Set
    End Property
    Private Sub ToolStripButtonNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonNext.Click
        LoadExample(ExampleIndex + 1)
    End Sub

    Private Sub ToolStripButtonPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonPrevious.Click
        LoadExample(ExampleIndex - 1)
    End Sub
    Private Sub ToolStripButtonPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonPaste.Click
        ' The processed HTML of the displayed example is sent to the host, not the Examples entry
        ' itself.
        RaiseEvent PasteExample(Me, New PasteExampleEventArgs(ExamplesHtmlView.ProcessedHtml))
    End Sub
    Private Sub SampleLink_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles SampleLink.LinkClicked
        ' The key comes from the example currently shown, which LoadExample has recorded in
        ' ExampleIndex.
        RaiseEvent LoadSample(Me, New LoadSampleEventArgs(_examplesContent(ExampleIndex).SampleKey))
    End Sub

    Private Sub Label1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Resize
        ' Keeps the link directly after the label whenever the label's width changes.
        SampleLink.Left = Label1.Right
    End Sub

    Private Sub ShowToggle_LocationChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowToggle.LocationChanged
        ' Keeps the tab strip's right edge flush with the toggle's left edge as the toggle moves.
        TabStrip1.Left = ShowToggle.Left - TabStrip1.Width
    End Sub

End Class
