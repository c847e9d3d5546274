Option Strict On
Option Explicit On 

Imports System.Xml.Serialization

Namespace Styles

    ''' <summary>
    ''' Represents an item within the collection of number formats that adhere to the style structure.
    ''' </summary>
    ''' <remarks></remarks>
    <CLSCompliant(True)> _
    <XmlRoot("NumberFormat")> _
    Public Class NumberFormatItem

        Inherits DataItem

        Dim _text As String

        ''' <summary>
        ''' Default constructor used for serialization purposes.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            'used for serialization purposes
        End Sub

        ''' <summary>
        ''' Creates a new instance of <see cref="Renvetro.Data.Styles.NumberFormatItem">NumberFormatItem</see>.
        ''' </summary>
        ''' <param name="id">The key for the item.</param>
        ''' <param name="text">A string expression that represents the number format.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal id As String, ByVal text As String)
            ' ID is the key in NumberFormatCollection, so set it before the item is added there.
            ' Text holds the format expression itself.
            MyBase.ID = id
            Me.Text = text
        End Sub

        ''' <summary>
        ''' Gets or sets a string expression that represents the number format.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlText()> _
        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal Value As String)
                ' Text is serialized as the element's text content. Unlike StyleBorder, this
                ' setter raises no PropertyChanged.
                _text = Value
            End Set
        End Property

    End Class

End Namespace
