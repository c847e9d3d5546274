' Event arguments that carry a style ID to handlers, with a settable Style a handler can fill in.
' Style stays Nothing until something assigns it.
Option Strict On
Option Explicit On 

Namespace Styles

    <CLSCompliant(True)> _
    Public Class GetStyleEventArgs

        Inherits EventArgs

        Private _styleID As String

        Private _style As StyleItem

        Sub New(ByVal styleID As String)
            MyBase.New()
            Me.StyleID = styleID
        End Sub

        Public Property StyleID() As String
            Get
                Return Me._styleID
            End Get
            Set(ByVal value As String)
                Me._styleID = value
            End Set
        End Property

        Public Property Style() As StyleItem
            Get
                Return Me._style
            End Get
            Set(ByVal value As StyleItem)
                Me._style = value
            End Set
        End Property

    End Class

End Namespace
