Imports System.Xml.Serialization

Namespace Global.Renvetro.SampleModel

    ''' <summary>
    ''' The sample catalogue, as the samples service sends it and as DefaultSamples.xml holds it:
    ''' &lt;Samples&gt;&lt;Sample Name="..." Title="..." Category="..." EditionId="..."&gt;&lt;Description&gt;...
    ''' </summary>
    <XmlRoot("Samples")> _
    Public Class Samples
        <XmlElement("Sample")> _
        Public Items As New List(Of Sample)
    End Class

    ''' <summary>
    ''' One sample plan. Its files are named after Name, one per format, e.g. "Bakery.bpdx" and
    ''' "Bakery.pdf"; EditionId names the edition that offers them for download.
    ''' </summary>
    Public Class Sample
        <XmlAttribute()> Public Name As String
        <XmlAttribute()> Public Title As String
        <XmlAttribute()> Public Category As String
        <XmlAttribute()> Public EditionId As String
        Public Description As String

        Public Function GetFilename(ByVal Extension As String) As String
            Return Name & "." & Extension
        End Function
    End Class

End Namespace
