' Represents a length as a number plus a web UnitType, parsed from text by System.Web's
' UnitConverter. Construction and every update go through _Convert. A bare number is read as an
' HTML font size step and turned into points. A pixel string is truncated to whole pixels for
' parsing, but a positive pixel value keeps the number from the original text. ConvertTo rewrites
' the unit in place through SizeConverter, so the object's type changes when it is converted.
Namespace Entity.DocStyleEntity

    <Serializable()> _
    Public Class DocUnit

        Private _type As System.Web.UI.WebControls.UnitType

        Private _IsEmpty As Boolean

        Private _Value As Double

        Public ReadOnly Property Type() As System.Web.UI.WebControls.UnitType
            Get
                Return Me._type
            End Get
        End Property

        Public ReadOnly Property IsEmpty() As Boolean
            Get
                Return Me._IsEmpty
            End Get
        End Property

        Public Property Value() As Double
            Get
                Return Me._Value
            End Get
            Set(ByVal Value As Double)
                ' Setting Value reparses the number on its own, so it is read as an HTML size
                ' step. Value = 3 gives 17px, which becomes about 12.73pt, and Value = 0 ends as
                ' 0px.
                _Convert(CStr(Value))
            End Set
        End Property

        Public ReadOnly Property TypeShort() As String
            Get
                Select Case _type
                    Case Web.UI.WebControls.UnitType.Inch
                        Return "in"
                    Case Web.UI.WebControls.UnitType.Percentage
                        Return "%"
                    Case Web.UI.WebControls.UnitType.Pica
                        Return "pc"
                    Case Web.UI.WebControls.UnitType.Pixel
                        Return "px"
                    Case Web.UI.WebControls.UnitType.Point
                        Return "pt"
                    Case Else
                        ' Other types fall back to the lower-cased enum name, giving "em", "ex",
                        ' "mm" or "cm".
                        Return _type.ToString.ToLower()
                End Select
            End Get
        End Property

        Public Sub New(ByVal strValue As String)

            _Convert(strValue)

        End Sub

        Public Sub ConvertTo(ByVal destinationType As Renvetro.TSD.Converter.SizeConverter.ConversionType)
            ' Only Em, Percentage, Pixel and Point have a SizeConverter source type. Any other
            ' unit, such as cm, is converted as if its value were pixels.
            Dim sourceType As Converter.SizeConverter.ConversionType = Converter.SizeConverter.ConversionType.NotSet
            Select Case _type
                Case Web.UI.WebControls.UnitType.Em
                    sourceType = Converter.SizeConverter.ConversionType.Ems
                Case Web.UI.WebControls.UnitType.Percentage
                    sourceType = Converter.SizeConverter.ConversionType.Percentage
                Case Web.UI.WebControls.UnitType.Pixel
                    sourceType = Converter.SizeConverter.ConversionType.Pixel
                Case Web.UI.WebControls.UnitType.Point
                    sourceType = Converter.SizeConverter.ConversionType.Point
            End Select
            If sourceType <> Converter.SizeConverter.ConversionType.NotSet Then
                ' Example: 12pt to Pixel returns about "16.02px". _Convert parses that as 16px but
                ' stores about 16.02, because the number in the text is read back.
                _Convert(Converter.SizeConverter.ConvertTo(sourceType, destinationType, Me.Value))
            Else
                _Convert(Converter.SizeConverter.ConvertTo(Renvetro.TSD.Converter.SizeConverter.ConversionType.Pixel, destinationType, Me.Value))
            End If
        End Sub

        Public Sub _Convert(ByVal strValue As String)

            Dim myString As String = strValue
            ' Plain numbers such as "3" or "2.5" pass this test. CInt rounds 2.5 to 2, the nearest
            ' even number, before the step lookup.
            If IsNumeric(myString) Then
                Dim myInt As Integer = CInt(myString)
                myString = Converter.SizeConverter.ConvertTo(Converter.SizeConverter.ConversionType.HTMLDocumentSize, Converter.SizeConverter.ConversionType.Point, myInt)
            End If

            ' Mono's Unit refuses fractional pixels where .NET truncates them; the value is read back below.
            If myString.EndsWith("px") Then myString = Fix(Val(myString)) & "px"
            Dim conv As New System.Web.UI.WebControls.UnitConverter
            Dim w As System.Web.UI.WebControls.Unit = CType(conv.ConvertFrom(myString), System.Web.UI.WebControls.Unit)

            Me._IsEmpty = w.IsEmpty
            Me._type = w.Type


            ' Reading strValue restores the fraction dropped above for pixel strings. A point
            ' result from a bare number, and a zero or negative pixel value, keep the parsed Unit
            ' value instead.
            If Me.Type = Web.UI.WebControls.UnitType.Pixel And w.Value > 0 Then
                Me._Value = Val(strValue)
            Else
                Me._Value = w.Value
            End If
        End Sub


    End Class

End Namespace
