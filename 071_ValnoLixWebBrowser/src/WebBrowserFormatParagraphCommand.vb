''' <summary>
''' Paragraph dialog for the P element around the selection. The paragraph's alignment and style are
''' read into a ParagraphFormat, and on OK the element is rewritten with the format's start tag.
''' </summary>
<CLSCompliant(False)> _
Public Class WebBrowserFormatParagraphCommand
    Inherits WebBrowserCommand

    Public Sub New(ByVal id As String, ByVal webBrowser As System.Windows.Forms.WebBrowser)
        MyBase.New(id, id, webBrowser)
    End Sub

    ''' <summary>
    ''' A ParagraphFormat from a paragraph's align attribute ("center", "right" or other) and its
    ''' style text, such as "MARGIN: 6pt 0in 12pt; LINE-HEIGHT: 150%".
    ''' </summary>
    Public Shared Function ReadParagraphFormat(ByVal align As String, ByVal cssText As String) As ParagraphFormat
        Dim xml As New Xml.XmlDocument
        Dim root As Xml.XmlElement = xml.CreateElement("formatParagraph")
        xml.AppendChild(root)
        root.AppendChild(xml.CreateElement("alignment")).InnerText = "justify" & align
        If Not String.IsNullOrEmpty(cssText) Then
            root.AppendChild(xml.CreateElement("spacing")).InnerText = cssText
        End If

        Dim format As New ParagraphFormat
        format.Deserialize(xml.OuterXml)
        Return format
    End Function

    ''' <summary>
    ''' The paragraph's HTML after formatting: the format's start tag around the same content.
    ''' </summary>
    Public Shared Function CreateParagraphHTML(ByVal format As ParagraphFormat, ByVal innerHTML As String) As String
        Return format.CreateHTMLTag() & innerHTML & "</P>"
    End Function

    Public Overrides Function Enabled() As Boolean
        Try
            Return GetParentElement(WebBrowser, "P") IsNot Nothing
        Catch
            Return False
        End Try
    End Function

    Public Overrides Function State() As Boolean
        Return False
    End Function

    Public Overrides Function Value() As Object
        Return Nothing
    End Function

    Public Overrides Sub Execute(ByVal args As Object)
        Dim paragraph As mshtml.IHTMLElement = GetParentElement(WebBrowser, "P")
        If paragraph Is Nothing Then Return

        Dim format As ParagraphFormat = ReadParagraphFormat(CStr(paragraph.getAttribute("align")), CStr(CObj(paragraph.style).cssText))
        Using dialog As New FormatParagraphDialog
            dialog.ParagraphFormat = format
            If dialog.ShowDialog() = DialogResult.OK Then
                paragraph.outerHTML = CreateParagraphHTML(format, paragraph.innerHTML)
                WebBrowser.Tag = "dirty"
                OnAfterExecute(Me)
            End If
        End Using
    End Sub
End Class
