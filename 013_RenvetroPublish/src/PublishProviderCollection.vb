' Collection of publish providers indexed by their ID, with one convenience property per
' well-known key. Each property returns the provider registered under a fixed string, such as the
' ID that BitmapExportProvider sets, or Nothing when that key is absent.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing.Printing


Public Class PublishProviderCollection : Inherits KeyedCollection(Of String, IPublishProvider)

    ''' <summary>
    ''' The key is read once when the item is added. The ID must be set before Add, a duplicate ID
    ''' throws, and changing the ID later does not rekey the item.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As IPublishProvider) As String
        Return item.ID
    End Function

    Public ReadOnly Property PrintProvider() As IPublishProvider
        Get
            ' Contains is checked first because the indexer throws for a missing key. Each
            ' property below follows the same pattern.
            If Contains("PrintProvider") Then
                Return Me("PrintProvider")
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property PreviewProvider() As IPublishProvider
        Get
            If Contains("PreviewProvider") Then
                Return Me("PreviewProvider")
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property RtfExportProvider() As IPublishProvider
        Get
            If Contains("RtfExportProvider") Then
                Return Me("RtfExportProvider")
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property PdfExportProvider() As IPublishProvider
        Get
            If Contains("PdfExportProvider") Then
                Return Me("PdfExportProvider")
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property BitmapExportProvider() As IPublishProvider
        Get
            If Contains("BitmapExportProvider") Then
                Return Me("BitmapExportProvider")
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property JpegExportProvider() As IPublishProvider
        Get
            If Contains("JpegExportProvider") Then
                Return Me("JpegExportProvider")
            Else
                Return Nothing
            End If
        End Get
    End Property

End Class
