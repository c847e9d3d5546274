Imports System.Xml.Serialization

''' <summary>
''' A rich-text item of the plan: its HTML text and the images embedded in it, kept as blobs.
''' </summary>
<XmlRoot("TextItem")> _
Public Class TextItem
    Inherits PlanItem
    Implements ITextImagesEmbedded

    Private _text As String
    Private _blobs As BlobItemCollection

    ''' <summary>
    ''' Raises PropertyChanged("Text"), which the text editor follows.
    ''' </summary>
    <XmlElement("Text")> _
    Public Property Text() As String Implements ITextImagesEmbedded.Text
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
            OnPropertyChanged("Text")
        End Set
    End Property

    <CLSCompliant(False)> _
    <XmlArray("Blobs"), XmlArrayItem("BlobItem")> _
    Public Property Blobs() As BlobItemCollection Implements ITextImagesEmbedded.Blobs
        Get
            Return _blobs
        End Get
        Set(ByVal value As BlobItemCollection)
            _blobs = value
        End Set
    End Property

End Class
