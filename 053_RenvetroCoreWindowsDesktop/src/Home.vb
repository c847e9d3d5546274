' Builds the Home view's help and info sections from data. Assigning HelpResourceGroups or
' InfoEntries disposes the controls built for the previous value and creates new ones while layout
' is suspended. Each help group becomes a top-down column headed by a bold label, and info entries
' alternate between the two panels of InfoContainer. Two GetFont overloads derive fonts by style
' or by size offset, falling back when the font cannot be created.
Option Explicit On
Option Strict On

Imports Renvetro.Core.Compatibility.Validation
Imports System.Collections.Generic

Partial Public Class Home

    Private _helpResourceGroups As List(Of HelpResources)
    Public Property HelpResourceGroups() As List(Of HelpResources)
        Get
            Return Me._helpResourceGroups
        End Get
        Set(value As List(Of HelpResources))
            Me._helpResourceGroups = value
            Me.HelpResourcesPanel.SuspendLayout()
            ' Runs backwards because disposing a control removes it from the collection and shifts
            ' later indexes. Only controls tagged with a HelpResources, which are the columns
            ' built below, are removed.
            For k As Integer = Me.HelpResourcesPanel.Controls.Count - 1 To 0 Step -1
                If TypeOf Me.HelpResourcesPanel.Controls(k).Tag Is HelpResources Then Me.HelpResourcesPanel.Controls(k).Dispose()
            Next
            For Each helpGroup In Me.HelpResourceGroups
                Dim flow As New FlowLayoutPanel
                flow.Tag = helpGroup
                flow.FlowDirection = FlowDirection.TopDown
                flow.WrapContents = False
                Dim label As New Label
                label.AutoSize = True
                label.Margin = New Padding(0)
                label.Font = Home.GetFont(Me.LabelHelpResources.Font, FontStyle.Bold)
                label.Text = helpGroup.Text
                label.ForeColor = Color.FromArgb(92, 94, 98)
                ' The column width starts at the label's width and grows to the widest link, so
                ' every entry fits without wrapping.
                Dim newwidth As Integer = label.Width
                flow.Controls.Add(label)
                For Each item In helpGroup
                    Dim help As New HelpLinkAdapter(item)
                    help.Margin = New Padding(0)
                    help.Font = Home.GetFont(label.Font, FontStyle.Regular)
                    newwidth = Math.Max(newwidth, help.Width)
                    flow.Controls.Add(help)
                Next
                flow.Width = newwidth
                Me.HelpResourcesPanel.Controls.Add(flow)
            Next
            Me.HelpResourcesPanel.ResumeLayout()
        End Set
    End Property

    ''' <summary>
    ''' If creating the styled font raises ArgumentException, the source font is returned unchanged.
    ''' </summary>
    Private Shared Function GetFont(ByVal Font As Drawing.Font, ByVal Style As Drawing.FontStyle) As Drawing.Font
        Try
            Return New Drawing.Font(Font, Style)
        Catch ex As System.ArgumentException
            Return Font
        End Try
    End Function


    Public Property Intro() As String
        Get
            Return Me.HtmlView1.Html
        End Get
        Set(value As String)
            Me.HtmlView1.Html = value
        End Set
    End Property

    Private _InfoEntries As InfoEntries
    Property InfoEntries() As InfoEntries
        Get
            Return Me._InfoEntries
        End Get
        Set(value As InfoEntries)
            Me._InfoEntries = value
            Me.InfoContainer.SuspendLayout()
            ' Both split panels are cleared, but only InfoEntry controls are removed, so any other
            ' controls in them stay.
            For Each infoPanel As Control In New Control() {Me.InfoContainer.Panel1, Me.InfoContainer.Panel2}
                For k As Integer = infoPanel.Controls.Count - 1 To 0 Step -1
                    If TypeOf infoPanel.Controls(k) Is InfoEntry Then infoPanel.Controls(k).Dispose()
                Next
            Next
            Dim i As Integer = 0
            For Each entryitem In Me._InfoEntries
                Dim entry As New InfoEntry(entryitem)
                ' Even positions go to Panel1 and odd ones to Panel2; for example, entries 0, 2
                ' and 4 land left and entries 1 and 3 land right.
                If i Mod 2 = 0 Then
                    Me.InfoContainer.Panel1.Controls.Add(entry)
                Else
                    Me.InfoContainer.Panel2.Controls.Add(entry)
                End If
                i += 1
                entry.Padding = New System.Windows.Forms.Padding(3, 6, 3, 6)
                entry.Dock = DockStyle.Top
                ' Docked controls are laid out from the back of the z-order forward, so bringing
                ' each new entry to the front docks it below the earlier ones. This keeps the list
                ' order from top to bottom.
                entry.BringToFront()
            Next
            Me.InfoContainer.ResumeLayout()
        End Set
    End Property

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Turns off automatic scaling, so control sizes are not rescaled for font or DPI changes.
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None

        ' Add any initialization after the InitializeComponent() call.
        Me.AutoScroll = True
    End Sub

    Private Sub Home_FontChanged(sender As Object, e As System.EventArgs) Handles MyBase.FontChanged
        ' Keeps the HTML view's font two units larger than the form's font.
        Me.HtmlView1.Font = Home.GetFont(Me.Font, 2)
    End Sub

    ''' <summary>
    ''' If the requested style raises ArgumentException, it retries with the source font's own style
    ''' at the same adjusted size.
    ''' </summary>
    Private Shared Function GetFont(ByVal Font As Drawing.Font, ByVal SizeOffset As Integer, Optional ByVal Style As Drawing.FontStyle = FontStyle.Regular) As Drawing.Font
        Try
            Return New Drawing.Font(Font.FontFamily, Font.Size + SizeOffset, Style)
        Catch ex As System.ArgumentException
            Return New Drawing.Font(Font.FontFamily, Font.Size + SizeOffset, Font.Style)
        End Try
    End Function

End Class
