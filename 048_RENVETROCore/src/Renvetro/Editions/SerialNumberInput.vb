Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Renvetro.Editions

    ''' <summary>
    ''' A box for typing a serial number in the shape its Mask gives.
    ''' </summary>
    Public Class SerialNumberInput
        Inherits MaskedTextBox

        ''' <summary>
        ''' The serial as typed, with the mask's literals.
        ''' </summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property SerialNumber() As String
            Get
                Return GetText(True)
            End Get
        End Property

        ''' <summary>
        ''' The serial as typed, without the mask's literals.
        ''' </summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property UnformattedSerialNumber() As String
            Get
                Return GetText(False)
            End Get
        End Property

        Private Function GetText(ByVal IncludeLiterals As Boolean) As String
            Dim Provider As MaskedTextProvider = MaskedTextProvider
            If Provider Is Nothing Then Return Text
            Return Provider.ToString(True, False, IncludeLiterals, 0, Provider.Length)
        End Function

    End Class

End Namespace
