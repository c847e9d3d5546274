' Hosts one HtmlContent and shows it in one of two child views. In read-only mode it goes to
' PopupHtmlView as rendered HTML with its actions. Otherwise it goes to TextBox1 as raw, editable
' HTML text. IsReadonly switches between the views and carries the current content across, so text
' edits survive the switch. The HtmlContent getter copies the textbox text back into the stored
' object.
Imports Renvetro.Core.Windows.Navigation
Imports Renvetro.Data
Imports Renvetro.HtmlContent

Partial Public Class EditableHtmlview


#Region "Construction and Destruction"


    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub


#End Region


#Region "EditableHtmlview"


    ''' <summary>
    ''' Passes straight through to the popup view and keeps no copy of its own.
    ''' </summary>
    Public Property PopupEntries() As Global.Renvetro.HtmlContent.PopupEntries
        Get
            Return PopupHtmlView.Popups
        End Get
        Set(ByVal value As Global.Renvetro.HtmlContent.PopupEntries)
            PopupHtmlView.Popups = value
        End Set
    End Property


    ''' <summary>
    ''' Sets the colour on both child views, so whichever one is visible matches the control.
    ''' </summary>
    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            MyBase.BackColor = value
            PopupHtmlView.BackColor = value
            TextBox1.BackColor = value
        End Set
    End Property


    Public Property IsReadonly() As Boolean
        Get
            Return _IsReadonly
        End Get
        Set(ByVal value As Boolean)
            ' Reading HtmlContent while the old mode is still set picks up any textbox edits.
            ' Assigning it after the flag flips loads that content into the newly visible view.
            If _IsReadonly <> value Then
                If (_HtmlContent Is Nothing) = False Then
                    Dim HtmlContent As Global.Renvetro.HtmlContent.HtmlContent = Me.HtmlContent
                    _IsReadonly = value
                    Me.HtmlContent = HtmlContent
                Else
                    _IsReadonly = value
                End If
                ' Visibility only changes here when the flag changes. The initial visibility
                ' therefore comes from the designer, not from the default of True below.
                TextBox1.Visible = Not _IsReadonly
                PopupHtmlView.Visible = _IsReadonly
            End If
        End Set
    End Property
    Private _IsReadonly As Boolean = True


    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public Property HtmlContent() As Global.Renvetro.HtmlContent.HtmlContent
        Get
            If (_HtmlContent Is Nothing) = False Then
                If _IsReadonly Then
                Else
                    ' In edit mode, reading the property changes the stored object: its Actions
                    ' are cleared and its Html is replaced by the textbox text.
                    _HtmlContent.Actions = Nothing
                    _HtmlContent.Html = TextBox1.Text
                End If
            End If
            Return _HtmlContent
        End Get
        Set(ByVal value As Global.Renvetro.HtmlContent.HtmlContent)
            _HtmlContent = value
            If _IsReadonly Then
                If (value Is Nothing) = False Then
                    PopupHtmlView.Actions = value.Actions
                    PopupHtmlView.PopupHtml = value.Html
                Else
                    PopupHtmlView.Actions = Nothing
                    PopupHtmlView.PopupHtml = Nothing
                End If
            Else
                If (value Is Nothing) = False Then
                    ' Turns every line ending into CRLF for the textbox. For example, "a\nb\r\nc"
                    ' becomes "a\rb\rc", then "a\r\nb\r\nc".
                    TextBox1.Text = value.Html.Replace(vbCrLf, Chr(13)).Replace(Chr(10), Chr(13)).Replace(Chr(13), vbCrLf)
                Else
                    TextBox1.Text = String.Empty
                End If
            End If
        End Set
    End Property
    Private _HtmlContent As Global.Renvetro.HtmlContent.HtmlContent


#End Region


End Class
