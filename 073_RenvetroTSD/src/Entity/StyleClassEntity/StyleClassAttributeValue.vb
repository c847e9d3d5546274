' Holds one raw style value string and classifies it once, at construction, into a
' StyleClassAttributeValueType by testing its first part against a fixed sequence of regexes.
' Readers get the value with double quotes stripped, split into parts, or as just the first part
' normalised. The order of the tests matters because the first regex that matches decides the
' type, and text matching none of them is classed as FontFamily.
#Region " Imports "

Imports Renvetro.TSD.Interfaces
Imports Renvetro.TSD.Constant

#End Region

Namespace Entity.StyleClassEntity
<Serializable()> Public Class StyleClassAttributeValue

#Region " Properties "
    Private _value As String
    Private _StyleClassAttributeValueType As StyleClassAttributeValueType

    Public ReadOnly Property Value() As String
        Get
            ' Quotes are removed on each read, while _value keeps them.
            Return _value.Replace("""", "")
        End Get
    End Property

    ''' <summary>
    ''' The first part is trimmed, lower-cased and unquoted; for "Bold, italic" the split gives
    ''' "Bold" and " italic", and this returns "bold".
    ''' </summary>
    Public ReadOnly Property FirstValue() As String
        Get
            If Values.Length > 0 Then
                Return Values(0).Trim.ToLower.Replace("""", "")
            End If
            Return ""
        End Get
    End Property


    Public ReadOnly Property Values() As String()
        Get
            ' Text containing "rgb" is never split, so a colour such as rgb(1,2,3) stays whole.
            ' Otherwise commas take precedence over slashes: "12px/14px" splits into two parts,
            ' but "a,b/c" splits only on the comma, into "a" and "b/c". The check is
            ' case-sensitive, so "RGB(1,2,3)" would be split on its commas.
            If _value.IndexOf("rgb") = -1 Then
                If _value.IndexOf(",") > -1 Then
                    Return _value.Split(","c)
                ElseIf _value.IndexOf("/") > -1 Then
                    Return _value.Split("/"c)
                End If
            End If
            Return New String() {_value}
        End Get
    End Property


    Public ReadOnly Property ValueType() As StyleClassAttributeValueType
        Get
            Return _StyleClassAttributeValueType
        End Get
    End Property

#End Region

#Region " Construction "

    Sub New(ByVal value As String)
        ' A Nothing value leaves _value unset and the type at the enum's default, and the string
        ' readers then throw when accessed.
        If value IsNot Nothing Then
            _value = value
            ' Only the first part is tested, so for "bold, 12px" the type comes from "bold". Where
            ' patterns overlap, the earlier test wins; text matching both the alignment and colour
            ' patterns is classed as Alignment.
            If StateMatchRegex.alignmentRegex.Match(FirstValue).Length > 0 Then
                _StyleClassAttributeValueType = StyleClassAttributeValueType.Alignment
            ElseIf StateMatchRegex.colorRegex.Match(FirstValue).Length > 0 Then
                _StyleClassAttributeValueType = StyleClassAttributeValueType.Color
            ElseIf StateMatchRegex.decorationRegex.Match(FirstValue).Length > 0 Then
                _StyleClassAttributeValueType = StyleClassAttributeValueType.Decoration
            ElseIf StateMatchRegex.styleCodeRegex.Match(FirstValue).Length > 0 Then
                _StyleClassAttributeValueType = StyleClassAttributeValueType.StyleCode
            ElseIf StateMatchRegex.weightRegex.Match(FirstValue).Length > 0 Then
                _StyleClassAttributeValueType = StyleClassAttributeValueType.Weight
            ElseIf StateMatchRegex.sizeRegex.Match(FirstValue).Length > 0 Then
                _StyleClassAttributeValueType = StyleClassAttributeValueType.Size
            ElseIf StateMatchRegex.textTransformRegex.Match(FirstValue).Length > 0 Then
                _StyleClassAttributeValueType = StyleClassAttributeValueType.TextTransform
            ElseIf StateMatchRegex.variantRegex.Match(FirstValue).Length > 0 Then
                _StyleClassAttributeValueType = StyleClassAttributeValueType.Variant
            Else
                ' Text that matches none of the patterns is treated as a font family name.
                _StyleClassAttributeValueType = StyleClassAttributeValueType.FontFamily
            End If
        End If
    End Sub

#End Region
End Class
End Namespace
