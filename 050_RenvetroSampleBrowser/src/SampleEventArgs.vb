''' <summary>
''' Carries a sample and its file name from the samples view to the window's Import and Open
''' handlers.
''' </summary>
Public Class SampleEventArgs
    Inherits EventArgs

    Public Sample As Renvetro.SampleModel.Sample
    Public Filename As String

    Public Sub New(ByVal Sample As Renvetro.SampleModel.Sample, ByVal Filename As String)
        Me.Sample = Sample
        Me.Filename = Filename
    End Sub
End Class
