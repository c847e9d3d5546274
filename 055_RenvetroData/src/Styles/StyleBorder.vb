Option Strict On
Option Explicit On

Imports System.Xml.Serialization

Namespace Styles

    ''' <summary>
    ''' Represents an edge of a cell.
    ''' </summary>
    ''' <remarks></remarks>
    <CLSCompliant(True)> _
    <XmlRoot("Border")> _
    Public Class StyleBorder

        Inherits DataItem

        ''' <summary>
        ''' Weight has no initializer and starts at the zero value of LineWeight. LineStyle starts
        ''' as Continuous.
        ''' </summary>
        Private _weight As LineWeight
        Private _color As String
        Private _lineStyle As LineStyle = LineStyle.Continuous

        ''' <summary>
        ''' Creates a new instance of <see cref="Renvetro.Data.Styles.StyleBorder">StyleBorder</see>.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Creates a new instance of <see cref="Renvetro.Data.Styles.StyleBorder">StyleBorder</see>.
        ''' </summary>
        ''' <param name="weight">A <see cref="Renvetro.Data.Styles.LineWeight">LineWeight</see> value that represents the weight of the border for the cell.</param>
        ''' <param name="color">The color of the border for the cell.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal weight As LineWeight, ByVal color As String)
            Me.Weight = weight
            Me.Color = color
        End Sub

        ''' <summary>
        ''' Get or set the color of the border for the cell.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlAttribute("Color")> _
        Public Property Color() As String
            Get
                Return _color
            End Get
            Set(ByVal Value As String)
                _color = Value
                OnPropertyChanged("Color")
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets a <see cref="Renvetro.Data.Styles.LineStyle">LineStyle</see> value that represents the style of the border for the cell.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>You cannot assign <see cref="Renvetro.Data.Styles.LineStyle.Double">Double</see> and <see cref="Renvetro.Data.Styles.LineStyle.Dot">Dot</see> 
        ''' to xls files.</remarks>
        <XmlAttribute("LineStyle")> _
        Public Property LineStyle() As LineStyle
            Get
                Return _lineStyle
            End Get
            Set(ByVal Value As LineStyle)
                _lineStyle = Value
                OnPropertyChanged("LineStyle")
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets a <see cref="Renvetro.Data.Styles.LineWeight">LineWeight</see> value that represents the weight of the border for the cell.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlAttribute("Weight")> _
        Public Property Weight() As LineWeight
            Get
                Return _weight
            End Get
            Set(ByVal Value As LineWeight)
                _weight = Value
                OnPropertyChanged("Weight")
            End Set
        End Property

        ''' <summary>
        ''' Returns the html string that represents this <see cref="Renvetro.Data.Styles.StyleBorder">StyleBorder</see>.
        ''' </summary>
        ''' <returns>Returns a <see cref="String">String</see> expression that represents the html string of this instance of <see cref="Renvetro.Data.Styles.StyleBorder">StyleBorder</see> or null/nothing if no border is available.</returns>
        ''' <remarks>In html there is no support for all weights of the lines that exist in xls styles. 
        ''' For this reason, the only weights supported are <see cref="Renvetro.Data.Styles.LineWeight.Medium">Medium</see>, <see cref="Renvetro.Data.Styles.LineWeight.Thick">Thick</see> and <see cref="Renvetro.Data.Styles.LineWeight.Thin">Thin</see>. Moreover, no style is supported: all lines are solid.</remarks>
        Public Function SerializeToHTML() As String
            ' A None weight yields Nothing, which tells StyleBorders to leave this edge out
            ' entirely.
            If Weight = LineWeight.None Then Return Nothing
            Dim result As String = Nothing
            ' LineStyle is not used here, so every rendered border is solid. Example: Thin with
            ' Color "black" gives "thin solid black".
            Select Case Weight
                Case LineWeight.Medium
                    result = "medium solid"
                Case LineWeight.Thick
                    result = "thick solid"
                Case LineWeight.Thin
                    result = "thin solid"
            End Select
            ' String concatenation treats a Nothing Color as empty, giving a trailing space as in
            ' "thin solid ".
            result = result & " " & Color
            Return result
        End Function

    End Class

End Namespace
