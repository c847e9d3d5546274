Imports DevComponents.DotNetBar

''' <summary>
''' Two stacked panels: Panel1 fills the space above, and Panel2, an ExpandablePanel, sits at the
''' bottom, PanelSize high while expanded and only its title bar high while collapsed. A splitter
''' between them lets the user resize Panel2 while it is expanded.
''' </summary>
Public Class SplitCollapser
    Inherits UserControl

    Public ReadOnly Panel1 As New Panel
    Public ReadOnly Panel2 As New ExpandablePanel

    Private ReadOnly Host As New Panel
    Private ReadOnly Splitter As New Splitter
    Private _PanelSize As Integer = 135

    Public Sub New()
        Panel1.Dock = DockStyle.Fill
        Panel2.Dock = DockStyle.Fill
        Host.Dock = DockStyle.Bottom
        Host.Height = _PanelSize
        Host.Controls.Add(Panel2)
        Splitter.Dock = DockStyle.Bottom
        ' The last control added docks first: Host at the bottom, the splitter above it, and
        ' Panel1 fills what is left.
        Controls.Add(Panel1)
        Controls.Add(Splitter)
        Controls.Add(Host)
        AddHandler Panel2.ExpandedChanged, AddressOf Panel2_ExpandedChanged
    End Sub

    Public ReadOnly Property ExpandablePanel As ExpandablePanel
        Get
            Return Panel2
        End Get
    End Property

    ''' <summary>
    ''' Height of Panel2 when expanded. While expanded it follows the splitter.
    ''' </summary>
    Public Property PanelSize As Integer
        Get
            If Panel2.Expanded Then Return Host.Height
            Return _PanelSize
        End Get
        Set(value As Integer)
            _PanelSize = value
            If Panel2.Expanded Then Host.Height = value
        End Set
    End Property

    Private Sub Panel2_ExpandedChanged(sender As Object, e As EventArgs)
        If Panel2.Expanded Then
            Host.Height = _PanelSize
        Else
            _PanelSize = Host.Height
            Host.Height = Panel2.TitleHeight
        End If
        Splitter.Visible = Panel2.Expanded
    End Sub

End Class
