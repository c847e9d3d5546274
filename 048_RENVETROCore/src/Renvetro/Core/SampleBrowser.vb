Namespace Renvetro.Core.SampleBrowser

    ''' <summary>
    ''' Browses the sample plans. Go returns what the user chose; a handler of Open or Import may
    ''' set Cancel to refuse the sample.
    ''' </summary>
    Public Interface ISampleBrowser
        Property AllowImport() As Boolean
        Property AllowOpen() As Boolean
        Function Go(ByVal Parent As Object, ByVal SampleKey As String) As SampleBrowserAction
        Event Import(ByVal sender As Object, ByVal e As OpenSampleEventArgs)
        Event Open(ByVal sender As Object, ByVal e As OpenSampleEventArgs)
    End Interface

    ''' <summary>
    ''' What was done in the sample browser, and with which file.
    ''' </summary>
    Public Class SampleBrowserAction
        Public Action As EnumAction
        Public Filename As String

        Public Sub New(ByVal Action As EnumAction)
            Me.Action = Action
        End Sub
    End Class

    ''' <summary>
    ''' OpenDocument and ImportDocument are other names of OpenFile and Import.
    ''' </summary>
    Public Enum EnumAction
        Close
        OpenFile
        Import
        OpenDocument = OpenFile
        ImportDocument = Import
    End Enum

End Namespace
