''' <summary>
''' The page SamplesView shows beside the list while no sample is chosen.
''' </summary>
Public Class DefaultPage
    Inherits UserControl

    Public Sub New()
        Dim Intro As New Label
        Intro.Dock = DockStyle.Fill
        Intro.Padding = New Padding(12)
        Intro.Text = "Sample Plans" & vbCrLf & vbCrLf & _
            "Choose a sample plan from the list to read about it. Search finds samples by title, category or description. " & _
            "View shows a sample as a document; Open opens it as a plan."
        Controls.Add(Intro)
    End Sub
End Class
