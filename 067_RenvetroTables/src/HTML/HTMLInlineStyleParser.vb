Imports System.Globalization
Imports Renvetro.Data.Styles

Namespace HTML

    ''' <summary>
    ''' Reads an inline style such as "text-align:right; width:25%". Names are matched ignoring
    ''' case; a declaration without ":" is skipped.
    ''' </summary>
    <CLSCompliant(True)> _
    Public Class HTMLInlineStyleParser

        Private _declarations As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(ByVal style As String)
            If style Is Nothing Then Return
            For Each declaration As String In style.Split(";"c)
                Dim colon As Integer = declaration.IndexOf(":"c)
                If colon > 0 Then
                    _declarations(declaration.Substring(0, colon).Trim) = declaration.Substring(colon + 1).Trim
                End If
            Next
        End Sub

        ''' <summary>
        ''' The value of a declaration, Nothing when the style has none of that name.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal name As String) As String
            Get
                Dim value As String = Nothing
                _declarations.TryGetValue(name, value)
                Return value
            End Get
        End Property

        ''' <summary>
        ''' text-align as one of the shared alignments, so callers may compare with Is: left gives
        ''' MiddleLeft, center MiddleCenter, right MiddleRight, and anything else Nothing.
        ''' </summary>
        Public ReadOnly Property Alignment() As AlignmentEnumClass
            Get
                Select Case LCase(Me("text-align"))
                    Case "left"
                        Return AlignmentEnumClass.MiddleLeft
                    Case "center"
                        Return AlignmentEnumClass.MiddleCenter
                    Case "right"
                        Return AlignmentEnumClass.MiddleRight
                    Case Else
                        Return Nothing
                End Select
            End Get
        End Property

        ''' <summary>
        ''' The width as written, for example "25%".
        ''' </summary>
        Public ReadOnly Property Width() As String
            Get
                Return Me("width")
            End Get
        End Property

        ''' <summary>
        ''' The number of the width without its unit: "25%" gives 25, no width gives 0.
        ''' </summary>
        Public Function GetWidthValue() As Double
            Dim text As String = Me.Width
            If text Is Nothing Then Return 0
            text = text.Trim.TrimEnd("%"c, "t"c, "p"c, "x"c, " "c)
            Dim value As Double
            Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, value)
            Return value
        End Function

    End Class

End Namespace
