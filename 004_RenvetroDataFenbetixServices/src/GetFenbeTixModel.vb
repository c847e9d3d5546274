Imports System.IO
Imports Renvetro.Xamlish
Imports Renvetro.Data
<Global.System.ComponentModel.DefaultProperty("Stream")>
Public Class GetFenbeTixModel
    Implements Renvetro.Xamlish.IMarkupExtension

    Public Stream As Stream
    Public FullHydration As Boolean = False


    ''' <summary>
    ''' Returns a new FenbeTixModel opened from Stream. FullHydration is passed through and defaults
    ''' to False.
    ''' </summary>
    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue

        Dim fenbetix = New FenbeTixModel
        fenbetix.OpenDocument(Stream, FullHydration)
        Return fenbetix

    End Function
End Class
