' Describes an HTML editing surface hosted in a Windows Forms WebBrowser, exposing its document
' content and styling, default paragraph format, commands, context menu, ready and dirty state,
' and a navigation event.
Imports Renvetro.Data
Imports Renvetro.Editor
Imports System.Windows.Forms

Public Interface IHTMLEditor
    Event Navigated(ByVal sender As Object)

    Property DocumentText() As String

    ReadOnly Property Document() As HtmlDocument
    Property BodyInnerHTML() As String

    Property BodyStyle() As Styles.StyleItem

    Property DefaultParagraphFormat() As ParagraphFormat

    ReadOnly Property IsReady() As Boolean

    Property Commands() As Renvetro.Views.CommandCollection

    Property IsDirty() As Boolean

    Property ContextMenuStrip() As ContextMenuStrip

    ReadOnly Property WebBrowser() As WebBrowser

End Interface
