''' <summary>
''' Sets the font size from a point size, as the toolbar's size box gives it. HTML knows seven
''' sizes, which stand for 8, 10, 12, 14, 18, 24 and 36 points.
''' </summary>
<CLSCompliant(False)> _
Public Class WebBrowserFontSizeCommand
    Inherits WebBrowserCommand

    Private Shared ReadOnly PointSizes() As Integer = {8, 10, 12, 14, 18, 24, 36}

    Public Sub New(ByVal id As String, ByVal webBrowser As System.Windows.Forms.WebBrowser)
        MyBase.New(id, "FontSize", webBrowser)
    End Sub

    ''' <summary>
    ''' The HTML size (1 to 7) of the largest listed point size not above pointSize; 1 below 8.
    ''' </summary>
    Public Shared Function GetHTMLSize(ByVal pointSize As Single) As Integer
        Dim size As Integer = 1
        For i As Integer = 0 To PointSizes.Length - 1
            If pointSize >= PointSizes(i) Then size = i + 1
        Next
        Return size
    End Function

    Public Overrides Sub Execute(ByVal args As Object)
        If args Is Nothing OrElse Not IsNumeric(args) Then Return
        MyBase.Execute(GetHTMLSize(CSng(args)))
    End Sub

    ''' <summary>
    ''' The point size of the selection's HTML size, or Nothing when sizes are mixed.
    ''' </summary>
    Public Overrides Function Value() As Object
        Dim size As Object = MyBase.Value()
        If size Is Nothing OrElse Not IsNumeric(size) Then Return Nothing
        Dim index As Integer = CInt(size) - 1
        If index < 0 OrElse index >= PointSizes.Length Then Return Nothing
        Return PointSizes(index)
    End Function
End Class
