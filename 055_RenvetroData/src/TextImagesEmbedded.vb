' Pairs a text string with a BlobItemCollection; the text constructor sets only Text, leaving
' Blobs Nothing until it is assigned.
#Region " TextImagesEmbedded "

<CLSCompliant(True)> Public Class TextImagesEmbedded
    Implements ITextImagesEmbedded


    <CLSCompliant(False)> _
    Public Property Blobs() As BlobItemCollection Implements ITextImagesEmbedded.Blobs

    Public Property Text() As String Implements ITextImagesEmbedded.Text

    Public Sub New()

    End Sub

    Public Sub New(ByVal text As String)
        MyClass.Text = text
    End Sub

End Class

#End Region
