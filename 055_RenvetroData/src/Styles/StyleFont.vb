' Describes one font as a name, a size held as text, and bold/italic flags, all serialized as XML
' attributes. It converts that description into a GDI+ Font, a CSS font declaration and HTML size
' steps. The Name, Size, Bold and Italic setters each call OnPropertyChanged from DataItem, and
' the Font setter goes through them. The Size setter normalizes large numbers before storing them.
' The Font getter parses the stored text back into a number through a tolerant private parser.
Imports System.Globalization

Namespace Styles
    <System.Xml.Serialization.XmlRoot("Font"), CLSCompliant(True)> Public Class StyleFont
        Inherits DataItem

        Private _name, _size As String
        Private _bold, _italic As Boolean
        Private _font As Font

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Assigns through the properties, so each value raises a change notification and the size
        ''' goes through the Size normalization.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal size As String, ByVal bold As Boolean, ByVal italic As Boolean)
            Me.Name = name
            Me.Size = size
            Me.Bold = bold
            Me.Italic = italic
        End Sub
        ''' <summary>
        ''' Neither bold nor italic.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal size As String)
            Me.New(name, size, False, False)
        End Sub

        <System.Xml.Serialization.XmlAttribute("Name")> Public Property Name() As String
            Get
                Return Me._name
            End Get
            Set(ByVal Value As String)
                Me._name = Value
                Me.OnPropertyChanged("Name")
            End Set
        End Property
        <System.Xml.Serialization.XmlAttribute("Size")> Public Property Size() As String
            Get
                Return Me._size
            End Get
            Set(ByVal Value As String)
                Try
                    ' In a culture whose currency decimal separator is not ".", "240" becomes "24"
                    ' and "1200" becomes "12"; with a "." separator the value is kept as given.
                    ' Text that fails to parse throws here, the exception is swallowed, and the
                    ' text is stored unchanged.
                    If Convert.ToDouble(Value) > 40 Then ' если задан размер в твипах, то переводим в пункты
                        Dim nfi As NumberFormatInfo = CultureInfo.CurrentCulture.NumberFormat
                        If nfi.CurrencyDecimalSeparator <> "." Then
                            Dim siz As Double = Convert.ToDouble(Value)
                            If siz >= 40 AndAlso siz <= 999 Then
                                Value = CStr(Convert.ToDouble(Value) / 10)
                            ElseIf siz > 999 Then
                                Value = CStr(Convert.ToDouble(Value) / 100)
                            End If
                        End If
                        nfi = Nothing
                    End If
                Catch ex As Exception
                End Try
                Me._size = Value
                Me.OnPropertyChanged("Size")
            End Set
        End Property
        <System.Xml.Serialization.XmlAttribute("Italic")> Public Property Italic() As Boolean
            Get
                Return Me._italic
            End Get
            Set(ByVal Value As Boolean)
                Me._italic = Value
                Me.OnPropertyChanged("Italic")
            End Set
        End Property
        <System.Xml.Serialization.XmlAttribute("Bold")> Public Property Bold() As Boolean
            Get
                Return Me._bold
            End Get
            Set(ByVal Value As Boolean)
                Me._bold = Value
                Me.OnPropertyChanged("Bold")
            End Set
        End Property

        ''' <summary>
        ''' Returns the size as a Single for the Font getter, or 0 if neither attempt parses. The
        ''' first try uses the current culture. On failure, '.', ' ' and ',' are all replaced by the
        ''' culture's currency decimal separator and parsing is tried once more.
        ''' </summary>
        Private Function ConvertTo(ByVal number As String) As Single
            Dim result As Single = 0
            Dim converted As Boolean = False
            Try
                result = Convert.ToSingle(number)
                converted = True
            Catch ex As Exception
                Dim a As Exception = ex
            End Try
            If Not converted Then
                Dim nfi As NumberFormatInfo = CultureInfo.CurrentCulture.NumberFormat
                number = number.Replace(".", nfi.CurrencyDecimalSeparator)
                number = number.Replace(" ", nfi.CurrencyDecimalSeparator)
                number = number.Replace(",", nfi.CurrencyDecimalSeparator)
                nfi = Nothing
                Try
                    result = Convert.ToSingle(number)
                Catch ex As Exception
                    Dim b As Exception = ex
                End Try
            End If
            Return result
        End Function


        <System.Xml.Serialization.XmlIgnore()> Public Property Font() As Font
            Get
                ' Each read builds a new Font from the stored fields, and that object belongs to
                ' the caller. The result is Nothing when Size is Nothing, or when construction
                ' throws, for example for a size that failed to parse and became 0.
                Dim result As Font
                Dim sz As Single = 0
                Try
                    If Not Nothing Is Me.Size Then
                        If Me.Bold And Me.Italic Then
                            'Bold and Italic
                            result = New Font(Me.Name, ConvertTo(Me.Size), FontStyle.Bold Or FontStyle.Italic)
                        ElseIf Me.Bold Then
                            'Bold
                            result = New Font(Me.Name, ConvertTo(Me.Size), FontStyle.Bold)
                        ElseIf Me.Italic Then
                            'Italic
                            result = New Font(Me.Name, ConvertTo(Me.Size), FontStyle.Italic)
                        Else
                            'regular
                            result = New Font(Me.Name, ConvertTo(Me.Size))
                        End If
                    End If
                Catch
                End Try
                Return result
            End Get
            Set(ByVal Value As Font)
                ' The size arrives as a Single and is stored as text through the Size setter, so a
                ' 10-point font is stored as "10".
                Me.Name = Value.Name
                Me.Size = Value.Size
                Me.Bold = Value.Bold
                Me.Italic = Value.Italic
            End Set
        End Property

        Public Function SerializeToHTML() As String
            ' With Bold True, Italic False, Size "24" and Name "Verdana", the result is font:
            ' bold 24pt "Verdana", serif. The culture's decimal separator in the size is rewritten
            ' to "." for CSS, and a Nothing size leaves just "pt".
            Dim css As String = "font: "
            If Me.Italic Then
                css &= " italic"
            End If
            If Me.Bold Then
                css &= " bold"
            End If
            css &= " " & If(Me.Size, String.Empty).Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".") & "pt"
            css &= " """ & Me.Name & """, serif"
            Return css
        End Function

        ''' <summary>
        ''' Maps HTML font size steps 1 to 7 onto point sizes. Any other text, including Nothing,
        ''' falls back to "10", the same as step 2.
        ''' </summary>
        Public Shared Function FontSizeHTMLtoPoints(ByVal htmlFontSize As String) As String
            Dim fntsize As String = "10"
            Select Case htmlFontSize
                Case "1"
                    fntsize = "8"
                Case "2"
                    fntsize = "10"
                Case "3"
                    fntsize = "12"
                Case "4"
                    fntsize = "14"
                Case "5"
                    fntsize = "18"
                Case "6"
                    fntsize = "24"
                Case "7"
                    fntsize = "36"
            End Select
            Return fntsize
        End Function

        Public Shared Function FontSizePointsToHTML(ByVal fontSizePoints As String) As String
            Dim fntsize As String
            Dim sz As Double = Convert.ToDouble(fontSizePoints)
            If sz >= 0 AndAlso sz <= 8 Then
                fntsize = "1"
            ElseIf sz >= 9 AndAlso sz <= 10 Then
                fntsize = "2"
            ElseIf sz >= 14 AndAlso sz <= 16 Then
                fntsize = "4"
            ElseIf sz >= 17 AndAlso sz <= 20 Then
                fntsize = "5"
            ElseIf sz >= 21 AndAlso sz <= 30 Then
                fntsize = "6"
            ElseIf sz > 30 Then
                fntsize = "7"
            Else
                fntsize = "3" '12 стандартный размер
            End If
            Return fntsize
        End Function

    End Class
End Namespace
