' Strips formatting from a text item's HTML for a command caller. Execute takes the item and an
' instruction. StripFormattingTags first drops font tags from the raw text. StripFormatting then
' loads the result into a reusable MSHTML document, clears the element style settings the
' instruction names, and writes the body's HTML back to the item. The instruction lives in a
' field, so it keeps the last value passed to Execute. GetParagraphFormat is a shared helper that
' turns topic settings into a paragraph format for the editor.
Imports Renvetro.Data
Imports ValnoLix

Namespace Renvetro.Core.Editor.Text
<CLSCompliant(False)> _
Public Class RemoveFormattingCommand
    Inherits ValnoLix.Windows.Forms.RemoveFormattingCommand

    Private _id As String
    ''' <summary>
    ''' Created once in the constructor and reused by every StripFormatting call, which clears it
    ''' before writing.
    ''' </summary>
    Private _document As mshtml.IHTMLDocument2
    Private _bodyStyle As Data.Styles.StyleItem
    ''' <summary>
    ''' Selects which style settings StripFormatting clears; Execute overwrites it from its second
    ''' argument.
    ''' </summary>
    Private _instruction As String = "RemoveFontFormatting"


    Public Sub New(ByVal id As String)
        _id = id
        Document = New mshtml.HTMLDocumentClass
    End Sub

    ''' <summary>
    ''' Always enabled, whatever the arguments.
    ''' </summary>
    Public Overrides Function Enabled() As Boolean
        Return True
    End Function

    Public Overrides Function Enabled(ByVal args As Object) As Boolean
        Return Enabled()
    End Function

    Public Overrides Sub Execute()
    End Sub

    ''' <summary>
    ''' Expects an array whose first element is the text item and whose second is the instruction
    ''' string, as built by the text editor controller; the elements are reached by late-bound
    ''' indexing on the Object argument.
    ''' </summary>
    Public Overrides Sub Execute(ByVal args As Object)
        Dim textItem As Fenbetix.TextItem = args(0)
        _instruction = CStr(args(1))
        StripFormatting(textItem)
    End Sub

    ''' <summary>
    ''' Works in two passes: the string pass removes font tags for both instructions, and the DOM
    ''' pass clears style properties. An instruction other than the two handled names changes no
    ''' styles, so only the tag pass affects the text.
    ''' </summary>
    Private Sub StripFormatting(ByVal textItem As Fenbetix.TextItem)
        Dim element As mshtml.IHTMLElement
        Dim html As String


        With Document
            ' Clears the previous call's content, since the same document object serves every
            ' topic.
            .clear()

            html = StripFormattingTags(textItem.Text)

            ' Wrapping in an HTML element lets the parser build a body whose innerHTML is read
            ' back below.
            .write("<HTML>" & html & "</HTML>")
            .close()

            Try
                ' A failure reading the element list skips all style clearing but still lets the
                ' body be written back below.
                For Each element In CType(.body.all, mshtml.IHTMLElementCollection)
                    With element
                        ' Errors on a single element are ignored so the remaining elements are
                        ' still processed.
                        Try
                            If .style IsNot Nothing Then
                                With .style
                                    Select Case _instruction
                                        Case "RemoveFontFormatting"
                                            .removeAttribute("fontSize", 1)
                                            .removeAttribute("fontFamily", 1)
                                            .removeAttribute("fontStyle", 1)
                                        Case "RemoveParagraphFormatting"
                                            .textAlign = ""
                                            .lineHeight = ""
                                            .margin = ""
                                    End Select
                                End With
                            End If
                            If _instruction = "RemoveParagraphFormatting" Then
                                ' Paragraph removal also drops the align attribute, which sits on
                                ' the element itself rather than in its style.
                                .removeAttribute("align", 1)
                            End If
                        Catch
                        End Try
                    End With
                Next
            Catch
            End Try


            ' The item receives the parsed body rather than the stripped string, so the style
            ' changes made above are what gets stored.
            textItem.Text = .body.innerHTML
        End With
    End Sub

    ''' <summary>
    ''' Scans one character at a time with 1-based Mid$ and InStr. Null or empty input gives an
    ''' empty string, and text without '&lt;font' in any case is returned as is. A '&lt;' starting
    ''' '&lt;FONT' or '&lt;/FONT' in any case, with a later '&gt;', is dropped up to that '&gt;'.
    ''' Every other tag is copied whole, and a '&lt;' with no later '&gt;' is copied as one
    ''' character. Example: '&lt;p&gt;&lt;font color=red&gt;Hi&lt;/font&gt;&lt;/p&gt;' becomes
    ''' '&lt;p&gt;Hi&lt;/p&gt;'.
    ''' </summary>
    Private Function StripFormattingTags(ByVal html As String) As String
        Dim intTagIndex As Integer
        Dim intCounter As Integer
        Dim intLength As Integer
        Dim strChar As String
        Dim strHTML As String = ""

        If String.IsNullOrEmpty(html) Then
            Return ""
        End If

        If html.ToLower.Contains("<font") = False Then
            Return html
        End If


        intLength = Len(html)
        intCounter = 1

        Do While intCounter <= intLength
            strChar = Mid$(html, intCounter, 1)

            Select Case strChar
                Case "<"

                    ' The '>' search starts two characters in, past '<F'; with no closing '>' the
                    ' tag falls through to the Else branch and is kept.
                    If UCase$(Mid$(html, intCounter, 5)) = "<FONT" AndAlso InStr(intCounter + 2, html, ">") > 0 Then
                        'Jump to the end of this tag
                        intTagIndex = InStr(intCounter + 2, html, ">")
                        intCounter = intTagIndex + 1
                    ElseIf UCase$(Mid$(html, intCounter, 6)) = "</FONT" AndAlso InStr(intCounter + 2, html, ">") > 0 Then
                        intTagIndex = InStr(intCounter + 2, html, ">")
                        intCounter = intTagIndex + 1
                    Else
                        ' For other tags the whole span from '<' to the next '>' is copied, so the
                        ' characters inside it are not examined one by one.
                        intTagIndex = InStr(intCounter + 1, html, ">")
                        If intTagIndex = 0 Then
                            strHTML = strHTML & strChar
                            intCounter = intCounter + 1
                        Else
                            strHTML = strHTML & Mid$(html, intCounter, intTagIndex - intCounter + 1)
                            intCounter = intTagIndex + 1
                        End If
                    End If

                Case Else
                    intCounter = intCounter + 1

                    strHTML = strHTML & strChar
            End Select
        Loop

        Return strHTML


    End Function

    Public Overloads Overrides Property ID() As String
        Get
            Return _id
        End Get
        Set(ByVal Value As String)
            _id = Value
        End Set
    End Property

    ''' <summary>
    ''' State always reports False and Value always returns Nothing, so the command exposes no
    ''' on/off state or value.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Overrides Function State() As Boolean
        Return False
    End Function

    Public Overrides Function Value() As Object
        Return Nothing
    End Function

    Public Property Document() As mshtml.IHTMLDocument2
        Get
            Return _document
        End Get
        Set(ByVal Value As mshtml.IHTMLDocument2)
            _document = Value
        End Set
    End Property

    Public Property BodyStyle() As Data.Styles.StyleItem
        Get
            Return _bodyStyle
        End Get
        Set(ByVal Value As Data.Styles.StyleItem)
            _bodyStyle = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps each topic setting to the matching paragraph format member. A setting value with no
    ''' matching Case leaves that member as the new ParagraphFormat set it. The text editor
    ''' controller applies the result as the editor's default paragraph format.
    ''' </summary>
    Public Shared Function GetParagraphFormat(ByVal topicSettingsWrapper As Data.Fenbetix.TopicSettingsWrapper) As ValnoLix.ParagraphFormat
        Dim pf As New ValnoLix.ParagraphFormat


        With pf
            Select Case topicSettingsWrapper.Alignment
                Case Data.Fenbetix.OptionsTopicAlignment.Left
                    .Align = ParagraphFormat.ParaAlignment.Left
                Case Data.Fenbetix.OptionsTopicAlignment.Center
                    .Align = ParagraphFormat.ParaAlignment.Center
                Case Data.Fenbetix.OptionsTopicAlignment.Right
                    .Align = ParagraphFormat.ParaAlignment.Right
            End Select

            ' Spacing values map one to one, for example Six becomes spacing6pt; SpacingBefore
            ' below uses the same mapping.
            Select Case topicSettingsWrapper.SpacingAfter
                Case Styles.ParagraphSpacing.Zero
                    .SpacingAfter = ParagraphFormat.ParaSpacing.spacing0pt
                Case Styles.ParagraphSpacing.Six
                    .SpacingAfter = ParagraphFormat.ParaSpacing.spacing6pt
                Case Styles.ParagraphSpacing.Twelve
                    .SpacingAfter = ParagraphFormat.ParaSpacing.spacing12pt
                Case Styles.ParagraphSpacing.Eighteen
                    .SpacingAfter = ParagraphFormat.ParaSpacing.spacing18pt
                Case Styles.ParagraphSpacing.Twentyfour
                    .SpacingAfter = ParagraphFormat.ParaSpacing.spacing24pt
                Case Styles.ParagraphSpacing.Thirty
                    .SpacingAfter = ParagraphFormat.ParaSpacing.spacing30pt
                Case Styles.ParagraphSpacing.Thirtysix
                    .SpacingAfter = ParagraphFormat.ParaSpacing.spacing36pt
                Case Styles.ParagraphSpacing.Fourtytwo
                    .SpacingAfter = ParagraphFormat.ParaSpacing.spacing42pt
            End Select

            Select Case topicSettingsWrapper.SpacingBefore
                Case Styles.ParagraphSpacing.Zero
                    .SpacingBefore = ParagraphFormat.ParaSpacing.spacing0pt
                Case Styles.ParagraphSpacing.Six
                    .SpacingBefore = ParagraphFormat.ParaSpacing.spacing6pt
                Case Styles.ParagraphSpacing.Twelve
                    .SpacingBefore = ParagraphFormat.ParaSpacing.spacing12pt
                Case Styles.ParagraphSpacing.Eighteen
                    .SpacingBefore = ParagraphFormat.ParaSpacing.spacing18pt
                Case Styles.ParagraphSpacing.Twentyfour
                    .SpacingBefore = ParagraphFormat.ParaSpacing.spacing24pt
                Case Styles.ParagraphSpacing.Thirty
                    .SpacingBefore = ParagraphFormat.ParaSpacing.spacing30pt
                Case Styles.ParagraphSpacing.Thirtysix
                    .SpacingBefore = ParagraphFormat.ParaSpacing.spacing36pt
                Case Styles.ParagraphSpacing.Fourtytwo
                    .SpacingBefore = ParagraphFormat.ParaSpacing.spacing42pt
            End Select

            ' ThreeHalve corresponds to one-and-a-half spacing.
            Select Case topicSettingsWrapper.LineSpacing
                Case Styles.LineSpacing.Double
                    .LineSpacing = ParagraphFormat.ParaLineSpacing.DoubleSpacing
                Case Styles.LineSpacing.ThreeHalve
                    .LineSpacing = ParagraphFormat.ParaLineSpacing.OnePointFiveSpacing
                Case Styles.LineSpacing.Single
                    .LineSpacing = ParagraphFormat.ParaLineSpacing.SingleSpacing
            End Select
        End With

        Return pf
    End Function
End Class
End Namespace
