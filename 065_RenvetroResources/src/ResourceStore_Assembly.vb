' Serves an assembly's embedded manifest resources by urn, building each resource id from the
' assembly's simple name followed by the urn. GetUrl copies a resource into a temp file that keeps
' the urn's extension and caches that path per urn, so repeated calls reuse one file. Dispose
' deletes every copied file and every temp file reserved while naming them, so callers should
' dispose the store once the URLs are no longer needed.
Imports System.Reflection
Imports System.IO

Public Class ResourceStore_Assembly
    Implements IResourceStore
    Implements IDisposable

    Public Source As System.Reflection.Assembly
    ''' <summary>
    ''' Maps a urn to the temp file it was written to, so each urn is externalized at most once per
    ''' instance.
    ''' </summary>
    Private ExternalizedResources As New Dictionary(Of String, String)
    ''' <summary>
    ''' The temp files whose names reserve those stems; they are deleted on Dispose too.
    ''' </summary>
    Private ReservedFiles As New List(Of String)
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Public Sub New(ByVal Source As System.Reflection.Assembly)
        Me.Source = Source
    End Sub

    Public Function Exists(ByVal Urn As String) As Boolean Implements IResourceStore.Exists
        Try
            ' Existence is tested by opening and closing the stream, so any failure at all, not
            ' only a missing resource, yields False.
            GetStream(Urn).Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function GetStream(ByVal Urn As String) As System.IO.Stream Implements IResourceStore.GetStream
        ' GetManifestResourceStream returns Nothing for an unknown name, and that case is turned
        ' into the library's urn exception.
        Dim resource As Stream = Source.GetManifestResourceStream(GetResourceId(Urn))
        If resource Is Nothing Then
            Throw New ResourceUrnNotFoundException(Urn)
        Else
            Return resource
        End If
    End Function

    Public Function GetUrl(ByVal Urn As String) As String Implements IResourceStore.GetUrl
        Return SaveResourceToFile(Urn)
    End Function

    Private Function GetResourceId(ByVal Urn As String) As String
        ' AssemblyName parses the full display name, so Name is only the simple name. For example,
        ' "Foo.Bar, Version=..." with urn "img.logo.png" gives "Foo.Bar.img.logo.png".
        Dim sourceAssembly As New AssemblyName(Source.FullName())
        Return sourceAssembly.Name & "." & Urn
    End Function

    Public Function UrlExists(ByVal Urn As String) As Boolean Implements IResourceStore.UrlExists
        Return Exists(Urn)
    End Function

    Private Function SaveResourceToFile(ByVal Id As String) As String
        If ExternalizedResources.ContainsKey(Id) Then Return ExternalizedResources(Id)
        Dim path As String = My.Computer.FileSystem.GetTempFileName
        Dim tempFile As String = path
        ' GetTempFileName creates an empty file, for example "tmpA1.tmp". The target keeps its
        ' stem but takes the urn's extension, so urn "x.png" gives "tmpA1.png", and a urn without
        ' an extension gives "tmpA1".
        path = IO.Path.Combine(IO.Path.GetDirectoryName(path), IO.Path.GetFileNameWithoutExtension(path) & IO.Path.GetExtension(Id))
        ' The created .tmp file is kept so that its stem stays taken while the copy exists. It is
        ' skipped when the urn itself ends in .tmp, because then it is the target file and must
        ' not be listed twice for deletion.
        If Not String.Equals(path, tempFile, StringComparison.OrdinalIgnoreCase) Then ReservedFiles.Add(tempFile)
        ' GetStream is evaluated before the FileStream is constructed, so a missing urn throws
        ' before the target file is created or cached.
        ReadWriteStream(GetStream(Id), New FileStream(path, FileMode.Create))
        ExternalizedResources.Add(Id, path)
        Return path
    End Function

    Private Sub ReadWriteStream(ByVal readStream As Stream, ByVal writeStream As Stream)
        Dim Length As Integer = 256
        Dim buffer(Length) As [Byte]
        Dim bytesRead As Integer
        Do
            bytesRead = readStream.Read(buffer, 0, Length)
            If bytesRead = 0 Then Exit Do
            writeStream.Write(buffer, 0, bytesRead)
        Loop
        ' Both streams are closed here, so callers hand over ownership of both.
        readStream.Close()
        writeStream.Close()
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag makes repeated Dispose calls do nothing; the files are deleted whether or not
        ' disposing is True.
        If Not Me.disposedValue Then
            For Each resource In ExternalizedResources.Values
                My.Computer.FileSystem.DeleteFile(resource)
            Next
            For Each reserved In ReservedFiles
                My.Computer.FileSystem.DeleteFile(reserved)
            Next
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
