' A list view row for one sample, keyed by the sample name, with title and category columns.
' IsLocal is stored as the image index: 0 means local and 1 means not local, and new items start
' as local.
Imports Renvetro.SampleModel

Friend Class SampleItem
    Inherits ListViewItem

    Public Sample As Renvetro.SampleModel.Sample

    Public Sub New(ByVal Sample As Renvetro.SampleModel.Sample)
        Me.Sample = Sample

        Me.Name = Sample.Name
        Me.SubItems.Add(Sample.Title)
        Me.SubItems.Add(Sample.Category)

        Me.ImageIndex = 0
    End Sub

    Public Property IsLocal() As Boolean
        Get
            Return ImageIndex = 0
        End Get
        Set(ByVal value As Boolean)
            If value Then
                ImageIndex = 0
            Else
                ImageIndex = 1
            End If
        End Set
    End Property
End Class
