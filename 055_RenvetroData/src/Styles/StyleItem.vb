' Describes one named style: a font, colors, borders, spacing, alignment, a number format, a free
' Tag string, and an optional nested StyleCollection used for table parts. The inherited ID is
' both the key in the owning StyleCollection and the source of the CSS selector. cssText gathers
' the font, colors, borders and spacing into one declaration list, and SerializeToHTML wraps that
' list in a rule.
Namespace Styles
    <System.Xml.Serialization.XmlRoot("Style"), CLSCompliant(True)> Public Class StyleItem
        Inherits DataItem

        ''' <summary>
        ''' Starts with an empty StyleFont, so the first constructor can set font fields directly
        ''' and the ID-only and parameterless constructors also leave Font non-null.
        ''' </summary>
        Private _font As StyleFont = New StyleFont
        Private _borders As StyleBorders
        Private _numberFormat As String
        Private _alignment As AlignmentEnumClass
        Private _backColor As String
        Private _foreColor As String
        Private _tag As String
        Private _styles As StyleCollection = Nothing
        Private _spacing As StyleSpacing

        Public Sub New(ByVal id As String, ByVal fontName As String, ByVal fontSize As String, ByVal fontBold As Boolean, ByVal fontItalic As Boolean)
            Me.ID = id
            Me.Font.Name = fontName
            Me.Font.Bold = fontBold
            Me.Font.Italic = fontItalic
            Me.Font.Size = fontSize
        End Sub

        ''' <summary>
        ''' Stores the given StyleFont instance itself, so later edits made through either reference
        ''' show up in both.
        ''' </summary>
        Public Sub New(ByVal id As String, ByVal font As StyleFont)
            Me.ID = id
            Me.Font = font
        End Sub

        Public Sub New(ByVal id As String)
            Me.ID = id
        End Sub

        Public Sub New()
        End Sub

        <System.Xml.Serialization.XmlElement("Font")> Public Property Font() As StyleFont
            Get
                Return Me._font
            End Get
            Set(ByVal Value As StyleFont)
                Me._font = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlElement("Alignment")> Public Property Alignment() As AlignmentEnumClass
            Get
                Return Me._alignment
            End Get
            Set(ByVal Value As AlignmentEnumClass)
                Me._alignment = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlElement("NumberFormat")> Public Property NumberFormat() As String
            Get
                Return Me._numberFormat
            End Get
            Set(ByVal Value As String)
                Me._numberFormat = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlElement("BackColor")> Public Property BackColor() As String
            Get
                Return Me._backColor
            End Get
            Set(ByVal Value As String)
                Me._backColor = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlElement("ForeColor")> Public Property ForeColor() As String
            Get
                Return Me._foreColor
            End Get
            Set(ByVal Value As String)
                Me._foreColor = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlElement("Borders")> Public Property Borders() As StyleBorders
            Get
                Return Me._borders
            End Get
            Set(ByVal Value As StyleBorders)
                Me._borders = Value
            End Set
        End Property

        Public Function SerializeToHTML() As String
            Dim s As String
            ' An ID of "Table", in any case, keeps its own spelling as an element selector.
            ' "Document" or "Body" becomes BODY. Any other ID becomes a class, so "H1" gives .H1
            ' {...}.
            Select Case Me.ID.ToLower
                Case "table"
                    s = Me.ID & " {"
                Case "document", "body"
                    s = "BODY {"
                Case Else
                    s = "." & Me.ID & " {"
            End Select
            s &= Me.cssText
            s &= "}"
            Return s
        End Function

        <System.Xml.Serialization.XmlIgnore()> Public ReadOnly Property cssText() As String
            Get
                ' Parts are joined with "; " in a fixed order: font, color, background, borders,
                ' spacing. Color strings that are Nothing or empty are skipped.
                Dim t As String
                If Not Me.Font Is Nothing Then
                    t &= Me.Font.SerializeToHTML
                End If
                If Not Me.ForeColor Is Nothing AndAlso Me.ForeColor <> "" Then
                    t &= "; color: " & Me.ForeColor
                End If
                If Not Me.BackColor Is Nothing AndAlso Me.BackColor <> "" Then
                    t &= "; background: " & Me.BackColor
                End If
                If Not Me.Borders Is Nothing Then
                    t &= "; " & Me.Borders.SerializeToHTML
                End If
                If Not Me.Spacing Is Nothing Then
                    Dim sc As String = Me.Spacing.SerializeToHTML
                    ' Spacing is added only when its serializer returns text, so a spacing object
                    ' with nothing to write adds no separator.
                    If Not sc Is Nothing Then t &= "; " & sc
                End If
                Return t
            End Get
        End Property


        <System.Xml.Serialization.XmlElement("Tag")> Public Property Tag() As String
            Get
                Return Me._tag
            End Get
            Set(ByVal Value As String)
                Me._tag = Value
            End Set
        End Property

        ''' <summary>
        ''' Nested styles serialize as a "Styles" element holding "StyleItem" children. The
        ''' collection stays Nothing unless set; CreateTableStyle sets it for every table style it
        ''' returns.
        ''' </summary>
        <System.Xml.Serialization.XmlArray("Styles"), System.Xml.Serialization.XmlArrayItem(GetType(StyleItem), ElementName:="StyleItem")> Public Property Styles() As StyleCollection
            Get
                Return Me._styles
            End Get
            Set(ByVal Value As StyleCollection)
                Me._styles = Value
            End Set
        End Property
        <System.Xml.Serialization.XmlElement("Spacing")> Public Property Spacing() As StyleSpacing
            Get
                Return Me._spacing
            End Get
            Set(ByVal Value As StyleSpacing)
                Me._spacing = Value
            End Set
        End Property
    End Class

End Namespace
