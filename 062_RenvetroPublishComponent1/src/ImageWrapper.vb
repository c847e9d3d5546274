' Wraps one serialized image element: the constructor reads its id to look up the matching
' embedded blob, then reads its alignment, width and height. ExtractAttribute is the shared
' scanner that ParseHTMLImageElement, GetHeightWidth and the constructor all use to pull values
' out of the raw tag text. Sizes come first from a px style value and otherwise from the height
' and width attributes. GetImageStream turns the looked-up blob into a readable stream for the
' caller.
Imports Renvetro.Data
Imports System
Imports System.IO

Public Class ImageWrapper
    Private _image As System.Drawing.Image
    Private _width As Integer
    Private _height As Integer
    ''' <summary>
    ''' Center is both the starting value and the value SetAlignment falls back to, so a missing or
    ''' unknown align attribute gives Center.
    ''' </summary>
    Private _alignment As C1.C1Preview.AlignHorzEnum = C1.C1Preview.AlignHorzEnum.Center
    ''' <summary>
    ''' Set only in the constructor, and left Nothing when the id is not in the embedded collection,
    ''' so BlobItem and GetImageStream must cope with Nothing.
    ''' </summary>
    Private ReadOnly _blobItem As BlobItem
    Sub New(ByVal imageHTML As String, ByVal embeddedImages As BlobItemCollection)
        Dim blobitm As BlobItem = Nothing

        'The id attribute of the serialized image contains its ID
        Dim id As String = ExtractAttribute("id", imageHTML)
        id = Replace(id, "RENVETRO://", "")
        If embeddedImages.Contains(id) Then
            _blobItem = embeddedImages(id)
        End If
        'what we do now is just massage the imageHTML to make it conform
        'to what a HTML renderer can understand. Renvetro serializer serializes
        'attributes that are not quite 'kosher' (example: width=54)
        'not that HTML renderers will care in most cases about missing quotes
        'but just in case..
        ParseHTMLImageElement(imageHTML)
    End Sub
    ''' <summary>
    ''' Width and Height are set together from one GetHeightWidth pass, so a dimension that can't be
    ''' read ends up as 0.
    ''' </summary>
    Private Sub ParseHTMLImageElement(ByVal imageHTML As String)
        SetAlignment(ExtractAttribute("align", imageHTML))
        Dim height As Integer
        Dim width As Integer
        GetHeightWidth(imageHTML, height, width)
        Me.Width = width
        Me.Height = height
    End Sub
    ''' <summary>
    ''' Each call builds a new MemoryStream rewound to position 0, so readers start at the first
    ''' byte; the caller owns and disposes it. Returns Nothing when no blob was matched.
    ''' </summary>
    Public Function GetImageStream() As Stream
        If Me.BlobItem IsNot Nothing Then
            Dim ms As New MemoryStream()
            Me.BlobItem.WriteToStream(ms)
            ms.Position = 0
            Return ms
        End If
        Return Nothing
    End Function
    Property Width As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property
    Property Height As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property
    ''' <summary>
    ''' 0 means "not found" throughout; a style value that is missing or 0 makes the code fall back
    ''' to the inline height or width attribute.
    ''' </summary>
    Private Sub GetHeightWidth(ByVal sHTML As String, ByRef imageHeight As Integer, ByRef imageWidth As Integer)
        ' A string that won't convert to Integer raises an error; Resume Next skips just that
        ' assignment, so the dimension stays 0 and the attribute fallback below still runs.
        On Error GoTo Err_Handler

        'style="FLOAT: right" WIDTH: 114.55pt,
        'HEIGHT: 85.55pt">	
        'Word 10 uses CSS, older versions use in-line attributes (height,width)
        Dim i As Long
        Dim j As Long

        imageHeight = 0
        imageWidth = 0

        Dim attr As String = ExtractAttribute("style", sHTML)
        If attr <> "" Then
            ' Example: style "WIDTH: 114px" finds "WIDTH:" case-insensitively, i moves just past
            ' the colon, j stops at "px", and Mid gives " 114", which trims to 114.
            i = InStr(1, attr, "WIDTH:", vbTextCompare)
            If i > 0 Then
                i = i + 6
                j = InStr(i, attr, "px", vbTextCompare)
                If j > 0 Then
                    imageWidth = Trim$(Mid$(attr, i, j - i))
                End If
            End If
            i = InStr(1, attr, "HEIGHT:", vbTextCompare)
            If i > 0 Then
                i = i + 7
                j = InStr(i, attr, "px", vbTextCompare)
                If j > 0 Then
                    imageHeight = Trim$(Mid$(attr, i, j - i))
                End If
            End If

        End If

        ' Checked separately from width, so a style that gives only one dimension still takes the
        ' other from its attribute.
        If imageHeight = 0 Then
            attr = ExtractAttribute("height", sHTML)
            If attr <> "" Then
                imageHeight = attr
            End If
        End If

        If imageWidth = 0 Then
            attr = ExtractAttribute("width", sHTML)
            If attr <> "" Then
                imageWidth = attr
            End If
        End If

        Exit Sub
Err_Handler:
        Resume Next
    End Sub
    ''' <summary>
    ''' Returns the text after the first case-insensitive match of name plus assign char, or "" when
    ''' there is no match. For example width=54&gt; gives "54" and id="x y" gives "x y".
    ''' </summary>
    Private Function ExtractAttribute( _
        ByVal attributeName As String, _
        ByVal sHTML As String, _
        Optional ByVal sAssignChar As String = "=") As String

        Dim i As Long
        Dim length As Long
        Dim j As Long
        Dim cKar As String
        Dim sAttribute As String
        Dim bQuote As Boolean

        i = InStr(1, sHTML, attributeName & sAssignChar, vbTextCompare)
        If i = 0 Then
            ExtractAttribute = ""
            Exit Function
        End If

        length = Len(sHTML)
        sAttribute = ""
        bQuote = False

        ' Scanning starts just after the assign char, so the first character read is either the
        ' opening quote or the value itself.
        For j = (i + Len(attributeName & sAssignChar)) To length
            cKar = Mid$(sHTML, j, 1)
            Select Case cKar
                ' The first quote only opens the value and is not copied; the second quote ends
                ' the scan.
                Case """"
                    If bQuote = True Then
                        Exit For
                    Else
                        bQuote = True
                    End If
                Case " "
                    If bQuote = True Then
                        sAttribute = sAttribute & Mid$(sHTML, j, 1)
                    Else
                        'style="WIDTH: 13.65pt; HEIGHT: 4.5pt">
                        If sAssignChar <> ":" Then
                            Exit For
                        End If
                        sAttribute = sAttribute & Mid$(sHTML, j, 1)
                    End If
                ' ">" ends the scan even inside quotes, so a quoted value can't run past the end
                ' of the tag.
                Case ">"
                    Exit For
                Case Else
                    ' In ":" mode a ";" ends one style declaration. In "=" mode it is kept, so a
                    ' quoted style keeps all its declarations.
                    If sAssignChar = ":" And cKar = ";" Then
                        Exit For
                    End If
                    sAttribute = sAttribute & Mid$(sHTML, j, 1)
            End Select
        Next

        ExtractAttribute = sAttribute

    End Function
    Property Alignment() As C1.C1Preview.AlignHorzEnum
        Get
            Return _alignment
        End Get
        Set(ByVal value As C1.C1Preview.AlignHorzEnum)
            _alignment = value
        End Set
    End Property
    ''' <summary>
    ''' LCase makes the match case-insensitive; "Left" and "LEFT" both give Left.
    ''' </summary>
    Private Sub SetAlignment(ByVal value As String)
        Dim val As String = LCase(value)
        If val = "left" Then
            Me.Alignment = C1.C1Preview.AlignHorzEnum.Left
        ElseIf val = "right" Then
            Me.Alignment = C1.C1Preview.AlignHorzEnum.Right
        Else
            'all we support. (NOTE: Expose center here if supported by Component1)
            Me.Alignment = C1.C1Preview.AlignHorzEnum.Center
        End If
    End Sub
    ReadOnly Property BlobItem As BlobItem
        Get
            Return _blobItem
        End Get
    End Property
End Class
