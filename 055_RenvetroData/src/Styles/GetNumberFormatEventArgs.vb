' Event arguments that carry a number-format ID to handlers, with a settable NumberFormat a
' handler can fill in. NumberFormat stays Nothing until something sets it.
Option Strict On
Option Explicit On 

Namespace Styles

    <CLSCompliant(True)> _
    Public Class GetNumberFormatEventArgs

        Inherits EventArgs

        Private _numberFormatID As String

        Private _numberFormat As NumberFormatItem

        Sub New(ByVal numberFormatID As String)
            MyBase.New()
            ' Set through the property, so the ID can also be changed later by a handler.
            Me.NumberFormatID = numberFormatID
        End Sub

        Public Property NumberFormatID() As String
            Get
                Return Me._numberFormatID
            End Get
            Set(ByVal value As String)
                Me._numberFormatID = value
            End Set
        End Property

        Public Property NumberFormat() As NumberFormatItem
            Get
                Return Me._numberFormat
            End Get
            Set(ByVal value As NumberFormatItem)
                Me._numberFormat = value
            End Set
        End Property
    End Class

End Namespace
