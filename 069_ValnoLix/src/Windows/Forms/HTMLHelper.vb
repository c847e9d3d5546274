Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ControlChars

Imports System.Collections.Generic


Namespace Windows.Forms
<CLSCompliant(False)> Public Class HTMLHelper

''' <summary>
''' Points each tagged image's src at the file path stored for its ID. An image whose ID isn't in
''' imageFiles keeps its src.
''' </summary>
Public Shared Sub UpdateImagesSrcAttribute(ByVal imageCollection As HtmlElementCollection, ByVal imageFiles As Dictionary(Of String, String))
    Dim objImg As HtmlElement
    Dim sRenvetroID As String
    Dim sNewSrc As String
    For Each objImg In imageCollection
        sRenvetroID = objImg.GetAttribute("id")
        If sRenvetroID <> "" AndAlso Left(sRenvetroID, 11) = "RENVETRO://" Then
            sRenvetroID = Right(sRenvetroID, Len(sRenvetroID) - 11)
            Try
                ' The Dictionary indexer throws on a missing key, so the Catch turns that into
                ' Nothing and the image is left alone.
                sNewSrc = imageFiles(sRenvetroID)
            Catch
                sNewSrc = Nothing
            End Try

            If Not sNewSrc Is Nothing Then
                'fix the forward slashes
                sNewSrc = Replace(sNewSrc, "\", "/")

                'for some reason, the img elements lose their file:/// reference
                If LCase(Left(sNewSrc, 8)) <> "file:///" Then sNewSrc = "file:///" & sNewSrc

                'set the new src path
                objImg.SetAttribute("src", sNewSrc)
            End If
        End If
    Next

End Sub

''' <summary>
''' Keeps imageBlobs in step with the images that remain. Untagged or unmatched images become new
''' blobs, and blobs no image refers to are removed.
''' </summary>
Public Shared Sub SaveImagesToBlobItemCollection(ByVal imageCollection As HtmlElementCollection, ByVal imageBlobs As Data.BlobItemCollection)
    Dim dicBlobByID As New Hashtable()
    Dim resBlob As Data.BlobItem

    'build a dictionary of the current blobs
    '   .. in this dictionary, we will remove the blobs which haven't been deleted,
    '       the leftovers will be removed
    For Each resBlob In imageBlobs
        ' Blob IDs must be unique; a duplicate makes Add throw before anything is changed.
        dicBlobByID.Add(resBlob.ID, resBlob)
    Next

    'iterate through each Img Element in the HTML
    '    for each Img element, look at the ID property.
    '    If no ID property, add this image to the collection
    '    If there is an ID tag, remove the corresponding blob from the dicBlobsByID dictionary
    '       .. if it can't be found, the image must have been added to our collection
    Dim objImg As HtmlElement
    Dim sRenvetroID As String
    For Each objImg In imageCollection
        ' An error on one image skips only that image; the rest are still processed.
        Try
            sRenvetroID = objImg.GetAttribute("id")

            'if the image doesn't have an ID, then add it
            If sRenvetroID = "" Then
                'this is a new image, add it to our collection
                AddImageToBlobCollection(objImg, imageBlobs)

            Else
                sRenvetroID = Right(sRenvetroID, Len(sRenvetroID) - 11)

                'check for an existing blob in the blob collection
                Dim resDupBlob As Data.BlobItem = Nothing
                Try
                    'this can throw an error if the dup isn't found
                    resDupBlob = imageBlobs(sRenvetroID)
                Catch ex As Exception
                End Try
                If resDupBlob Is Nothing Then
                    'its not the original, must be a duplicate
                    AddImageToBlobCollection(objImg, imageBlobs)
                Else
                    'remove the image, so the dups don't get deleted
                    Try
                        ' Removing the entry keeps this blob. A second image with the same ID
                        ' finds it already gone, which is harmless.
                        dicBlobByID.Remove(resDupBlob.ID)
                    Catch
                    End Try
                End If
            End If
        Catch ex As Exception
            'moving on...
        End Try
    Next

    'remove the leftover blobs in the Blobs collection
    For Each resBlob In dicBlobByID.Values
        ' This loops over the Hashtable, not imageBlobs, so removing from imageBlobs doesn't
        ' change the collection being enumerated.
        Try
            imageBlobs.Remove(resBlob)
        Catch ex As Exception
        End Try
    Next
End Sub

''' <summary>
''' Copies the image file into WriteFilesDirectory as a new blob and tags the element so the next
''' sync matches it.
''' </summary>
Public Shared Sub AddImageToBlobCollection(ByVal imgElement As System.Windows.Forms.HtmlElement, ByVal imageBlobs As Data.BlobItemCollection)
    'the new images are in the application's temp directory
    '   lets create new resources for this stuff
    Dim sImgFile As String = Replace(imgElement.GetAttribute("src"), "file:///", "", 1, -1, CompareMethod.Text)
    sImgFile = Replace(sImgFile, "file:", "", 1, -1, CompareMethod.Text)
    sImgFile = Replace(sImgFile, "/", "\", 1, -1, CompareMethod.Text)
    sImgFile = Replace(sImgFile, "%20", " ")
    sImgFile = Replace(sImgFile, "%25", "%")

    Dim resNewBlob As Data.BlobItem = imageBlobs.LoadFile(sImgFile, True)
    Dim sNewFileLocation As String = imageBlobs.WriteFilesDirectory & "\" & resNewBlob.GetFileName
    ' A src that starts with http: can't be copied with FileCopy, so the blob writes its loaded
    ' data instead.
    If sImgFile.StartsWith("http:") Then
        resNewBlob.WriteFile(imageBlobs.WriteFilesDirectory & "\" & resNewBlob.GetFileName)
    Else
        FileCopy(sImgFile, sNewFileLocation)
    End If

    SetImgElementAttributes(imgElement, resNewBlob, sNewFileLocation)
End Sub

Public Shared Sub SetImgElementAttributes(ByVal imgElement As System.Windows.Forms.HtmlElement, ByVal blobItem As Data.BlobItem, ByVal newSrcPath As String)
    imgElement.SetAttribute("src", "file:///" & newSrcPath)
    imgElement.SetAttribute("id", "RENVETRO://" & blobItem.ID)

End Sub

Public Shared Function StripImgSRCTempPath(ByVal html As String, ByVal sTempPath As String) As String
    Dim sNewHTML = html
    If Not sTempPath.EndsWith("\") Then sTempPath &= "\"
    Try
        Dim sRegStr As String = "file:///" & sTempPath
        sNewHTML = Replace(sNewHTML, sRegStr, "")
        sTempPath = Replace(sTempPath, "\", "/")
        sRegStr = "file:///" & sTempPath
        sNewHTML = Replace(sNewHTML, sRegStr, "")
        sNewHTML = Replace(sNewHTML, sTempPath, "")
        Return sNewHTML
    Catch ex As Exception
        ' On any error the input HTML is returned unchanged.
        Return html
    End Try
End Function

End Class
End Namespace
