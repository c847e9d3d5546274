' Defines the XML shape of legacy style data and converts it to the Renvetro.Data.Styles model.
' The XmlSerialization attributes map a "Styles" root of Style elements, each with optional Font,
' Alignment, Number, Border and Pattern children, onto these classes; CreateNewStyles then turns
' every Style into a StyleItem. Colors arrive as OLE integers and leave as HTML color strings, and
' border edges arrive as integer codes mapped to a line style and weight. Alignment and number
' format are read but not carried into the new items.
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Namespace Legacy

#Region " OtherPropertyCollection "

    <CLSCompliant(False)> _
    Public Class OtherPropertyCollection
        Inherits System.Collections.ObjectModel.Collection(Of OtherPropertyItem)

#Region " New "

        Sub New()
        End Sub

#End Region

    End Class

#End Region

#Region " OtherPropertyItem "

    ''' <summary>
    ''' Name-value item read from a "Prop" element; the legacy "Name" attribute is routed to ID
    ''' through NameVB6.
    ''' </summary>
    <XmlRoot("Prop")> _
    Public Class OtherPropertyItem
        Inherits NameValueItem

#Region " New "

        Sub New()
        End Sub

        Sub New(ByVal Name As String, ByVal Value As Object)

            MyBase.New(Name, Value)

        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' The getter returns Nothing, and XmlSerializer writes no attribute for a Nothing value,
        ''' so "Name" is read when deserializing but never written.
        ''' </summary>
        <XmlAttribute("Name")> _
        Public Property NameVB6() As String
            Set(ByVal Value As String)
                Me.ID = Value
            End Set
            Get
                Return Nothing
            End Get
        End Property

#End Region

#Region " Methods "

        Public Overrides Function ToString() As String

            Return MyBase.ToString
        End Function

#End Region

    End Class

#End Region

#Region " Styles "

    <XmlRoot("Styles")> _
    Public Class Styles
        Inherits BindingList(Of Style)

#Region " Functions "

        ''' <summary>
        ''' Items are created in the order of this list and added to the result before their
        ''' properties are filled in.
        ''' </summary>
        Public Function CreateNewStyles() As Renvetro.Data.Styles.StyleCollection

            Dim newStyles As Renvetro.Data.Styles.StyleCollection = New Renvetro.Data.Styles.StyleCollection
            Dim newStyle As Renvetro.Data.Styles.StyleItem

            For Each oldStyle As Style In Me

                newStyle = New Renvetro.Data.Styles.StyleItem
                newStyles.Add(newStyle)
                With newStyle

                    .ID = oldStyle.StyleID

                    If oldStyle.Font IsNot Nothing Then
                        .Font = New Renvetro.Data.Styles.StyleFont(oldStyle.Font.Name, oldStyle.Font.Size, oldStyle.Font.Bold, oldStyle.Font.Italic)

                        ' A zero color leaves ForeColor unset instead of passing through
                        ' HTMLColorFromOLE, which would turn it into "White".
                        If oldStyle.Font.Color <> 0 Then
                            .ForeColor = HTMLColorFromOLE(oldStyle.Font.Color)
                        End If
                    End If

                    ' BackColor comes from the pattern's foreground color; Fill and
                    ' ColorBackground are not used.
                    If oldStyle.Pattern IsNot Nothing Then
                        .BackColor = HTMLColorFromOLE(oldStyle.Pattern.ColorForeground)
                    End If

                    ' Borders is created only when a Border element was present, so styles without
                    ' one leave Borders untouched.
                    If oldStyle.Border IsNot Nothing Then

                        .Borders = New Renvetro.Data.Styles.StyleBorders
                        With .Borders

                            ApplyPropertiesToStyleBorder(.EdgeBottom, oldStyle.Border.Bottom)
                            ApplyPropertiesToStyleBorder(.EdgeLeft, oldStyle.Border.Left)
                            ApplyPropertiesToStyleBorder(.EdgeRight, oldStyle.Border.Right)
                            ApplyPropertiesToStyleBorder(.EdgeTop, oldStyle.Border.Top)

                        End With

                    End If

                End With

            Next

            Return newStyles

        End Function

#End Region

#Region " Methods "

        ''' <summary>
        ''' Maps a legacy edge code to line style and weight: 0 means no line, 1 thin, 2 medium, and
        ''' any other value, negative ones included, a thick continuous line.
        ''' </summary>
        Private Sub ApplyPropertiesToStyleBorder(ByRef border As Renvetro.Data.Styles.StyleBorder, ByVal oldBorderValue As Integer)

            Select Case oldBorderValue
                Case 0
                    border.LineStyle = Renvetro.Data.Styles.LineStyle.None
                    border.Weight = Renvetro.Data.Styles.LineWeight.None

                Case 1
                    border.LineStyle = Renvetro.Data.Styles.LineStyle.Continuous
                    border.Weight = Renvetro.Data.Styles.LineWeight.Thin

                Case 2
                    border.LineStyle = Renvetro.Data.Styles.LineStyle.Continuous
                    border.Weight = Renvetro.Data.Styles.LineWeight.Medium

                Case Else
                    border.LineStyle = Renvetro.Data.Styles.LineStyle.Continuous
                    border.Weight = Renvetro.Data.Styles.LineWeight.Thick

            End Select

        End Sub

        ''' <summary>
        ''' Zero short-circuits to "White". For plain RGB values, FromOle reads the low three bytes
        ''' as red, green and blue, and ToHtml yields a hex string, so 255 becomes "#FF0000".
        ''' </summary>
        Private Function HTMLColorFromOLE(ByVal oleColor As Integer) As String

            If oleColor = 0 Then Return "White"

            Dim color As System.Drawing.Color = System.Drawing.ColorTranslator.FromOle(oleColor)
            HTMLColorFromOLE = System.Drawing.ColorTranslator.ToHtml(color)

        End Function

#End Region

    End Class

#End Region

#Region " Style "

    ''' <summary>
    ''' One legacy style; StyleID becomes the new item's ID, and each child element is optional,
    ''' arriving as Nothing when absent.
    ''' </summary>
    Public Class Style

        <XmlAttribute("StyleID")> _
        Public StyleID As String
        <XmlElement("Font")> _
        Public Font As Legacy.FontVB6
        <XmlElement("Alignment")> _
        Public Alignment As Legacy.AlignmentVB6
        <XmlElement("Number")> _
        Public Number As Legacy.NumberFormatVB6
        <XmlElement("Border")> _
        Public Border As Legacy.BorderVB6
        <XmlElement("Pattern")> _
        Public Pattern As Legacy.PatternVB6

    End Class

    Public Class FontVB6

        <XmlAttribute("Name")> _
        Public Name As String
        <XmlAttribute("Size")> _
        Public Size As Integer
        <XmlAttribute("Color")> _
        Public Color As Integer
        <XmlIgnore()> _
        Public Bold As Boolean
        ''' <summary>
        ''' Bold is filled only through this string attribute: "true" in any letter case sets it,
        ''' and any other text clears it. The getter returns Nothing, so the attribute is not
        ''' written back when serializing.
        ''' </summary>
        <XmlAttribute("Bold")> _
        Public Property BoldAsString() As String
            Set(ByVal Value As String)
                Select Case Value.ToLower
                    Case "true"
                        Me.Bold = True
                    Case Else
                        Me.Bold = False
                End Select
            End Set
            Get
                Return Nothing
            End Get
        End Property
        <XmlIgnore()> _
        Public Italic As Boolean
        ''' <summary>
        ''' Same handling as BoldAsString, applied to Italic.
        ''' </summary>
        <XmlAttribute("Italic")> _
        Public Property ItalicAsString() As String
            Set(ByVal Value As String)
                Select Case Value.ToLower
                    Case "true"
                        Me.Italic = True
                    Case Else
                        Me.Italic = False
                End Select
            End Set
            Get
                Return Nothing
            End Get
        End Property
    End Class

    Public Class AlignmentVB6

        <XmlAttribute("Horizontal")> _
        Public Horizontal As Integer
        <XmlAttribute("Vertical")> _
        Public Vertical As Integer

    End Class

    Public Class NumberFormatVB6

        <XmlAttribute("Format")> _
        Public Format As String

    End Class

    ''' <summary>
    ''' Integer edge codes consumed by ApplyPropertiesToStyleBorder.
    ''' </summary>
    Public Class BorderVB6

        <XmlAttribute("Left")> _
        Public Left As Integer
        <XmlAttribute("Right")> _
        Public Right As Integer
        <XmlAttribute("Top")> _
        Public Top As Integer
        <XmlAttribute("Bottom")> _
        Public Bottom As Integer

    End Class

    Public Class PatternVB6

        <XmlAttribute("Fill")> _
        Public Fill As Integer
        <XmlAttribute("CrForeground")> _
        Public ColorForeground As Integer
        <XmlAttribute("CrBackground")> _
        Public ColorBackground As Integer
    End Class

#End Region

End Namespace
