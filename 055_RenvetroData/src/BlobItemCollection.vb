'$$ Blob Items
<System.Xml.Serialization.XmlRoot("BlobItem")> _
Public Class BlobItem
    Inherits DataItem
    Sub New()
        MyBase.New()
        ' The ID is a GUID with its hyphens removed, so it is 32 hex characters. It is the
        ' collection key and the base of every file name built from this blob.
        ID = System.Guid.NewGuid.ToString.Replace("-", "")
    End Sub
    '$$ Create a blob from a stream
    Sub New(ByVal st As System.IO.Stream)
        Me.New()
        Dim br As New System.IO.BinaryReader(st)
        ' Rewinds first so the whole stream is read even when the caller has just written to
        ' it. The PNG conversion below relies on this, because Bitmap.Save leaves its stream
        ' at the end.
        st.Position = 0
        _data = br.ReadBytes(st.Length)
        ' Closing the BinaryReader also closes the stream that was passed in.
        br.Close()
    End Sub
    Sub New(ByVal fileName As String)
        Me.New
        LoadFile(fileName)
        SetExtensionHelper(fileName)
    End Sub
    '$ Sets the file extension based on a given filename
    Private Sub SetExtensionHelper(ByVal filename As String)
        ' i is the index just after the last dot, or 0 when there is no dot. For example,
        ' "a.b.jpg" gives "jpg", and "readme" leaves Extension unchanged.
        Dim i As Integer = filename.LastIndexOfAny(".") + 1
        If i > 0 AndAlso i > filename.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1 Then
            Extension = filename.Substring(i)
        End If
    End Sub
    Private _extension As String
    <System.Xml.Serialization.XmlElement("Extension")> _
    Public Property Extension() As String
        Get
            Return _extension
        End Get
        Set(ByVal value As String)
            _extension = value
        End Set
    End Property
    Private _data As Byte()
    <System.Xml.Serialization.XmlElement("Data")> _
    Public Property Data() As Byte()
        Get
            Return _data
        End Get
        Set(ByVal value As Byte())
            _data = value
        End Set
    End Property
    '$$ File directory
    Private _fileDirectory As String
    '$ Example: If Not XMLParser.BlobItems("1234567890").Extension Is Nothing Then oMessage.BackgroundImage = Bitmap.FromFile(XMLParser.BlobItems("1234567890").GetFilename)
    Public Function GetFileName() As String
        If Not Extension Is Nothing Then
            Return CheckFileName(ID & "." & Extension)
        Else
            Return CheckFileName(ID)
        End If
    End Function
    '$ Ensures the name is a single file name without any directory part
    Private Shared Function CheckFileName(ByVal fn As String) As String
        ' Rejects empty names, "." and "..", and any invalid file name character, including
        ' path separators. This keeps the result a bare name inside the target directory.
        If fn Is Nothing OrElse fn.Length = 0 OrElse fn = "." OrElse fn = ".." OrElse fn.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) >= 0 Then
            Throw New InvalidOperationException("Invalid blob file name: " & fn)
        End If
        Return fn
    End Function
    '$$ Temp file path
    '$ Example: If Not XMLParser.BlobItems("1234567890").Extension Is Nothing Then oMessage.BackgroundImage = Bitmap.FromFile(XMLParser.BlobItems("1234567890").WriteFile)
    Public Function GetTempFilePath() As String
        Dim fn As String
        If Not Extension Is Nothing Then
            fn = ID & "." & Extension
        Else
            fn = ID
        End If
        Return My.Computer.FileSystem.SpecialDirectories.Temp & "\" & CheckFileName(fn)
    End Function
    '$$ Writes a file
    Public Sub WriteFile(ByVal fileName As String)
        ' False overwrites an existing file instead of appending to it.
        My.Computer.FileSystem.WriteAllBytes(fileName, _data, False)
    End Sub
    Public Function WriteFile() As String
        'declare the fileStream
        Dim fn As String = GetTempFilePath()
        My.Computer.FileSystem.WriteAllBytes(fn, _data, False)
        Return fn
    End Function
    Public Sub WriteToStream(ByVal stream As System.IO.Stream)
        Dim bw As New System.IO.BinaryWriter(stream)
        bw.Write(Data)
    End Sub
    '$$ Load file
    Public Sub LoadFile(ByVal fileName As String)
        ' Any failure is passed on to the caller. _data and Extension then keep their previous
        ' values.
        Try
            ' Only names starting with "http:\\" are downloaded, with backslashes turned into
            ' slashes for the URL. Everything else is read from disk.
            If fileName.StartsWith("http:\\") Then
                Dim fc As New System.Net.WebClient()
                _data = fc.DownloadData(fileName.Replace("\", "/"))
                fc = Nothing
            Else
                _data = My.Computer.FileSystem.ReadAllBytes(fileName)
            End If
            'Set Extension
            SetExtensionHelper(fileName)
        Catch
            Throw
        End Try
    End Sub
End Class
'$$ Blob Item Collection
<System.Xml.Serialization.XmlRoot("Blobs")>
Public Class BlobItemCollection
    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, BlobItem)
    ''' <summary>
    ''' Items are keyed by ID. Adding a second item with an ID already present throws.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As BlobItem) As String
        Return item.ID
    End Function
    '$$ Writes all files to a given directory
    '$ Example: Pictures.WriteFiles(My.Computer.FileSystem.SpecialDirectories.Temp) writes all files to SysTemp
    Public Function WriteFiles(ByVal writeFilesDirectory As String) As Dictionary(Of String, String)
        Dim retval As New Dictionary(Of String, String)
        ' Each item has its own Try, so a failure leaves only that item out of the map and
        ' the remaining files are still written.
        For Each item As BlobItem In Me
            Try
                item.WriteFile(writeFilesDirectory + "\" + item.GetFileName)
                retval.Add(item.ID, writeFilesDirectory + "\" + item.GetFileName)
            Catch
            End Try
        Next
        Return retval
    End Function
    '$$ Writes all files to the WriteFilesDirectory [default: SysTemp]
    Public Function WriteFiles() As Dictionary(Of String, String)
        Return WriteFiles(WriteFilesDirectory)
    End Function
    '$$ Target directory for files written by the WriteFiles() method
    Private _writeFilesDirectory As String
    Public Property WriteFilesDirectory() As String
        Get
            ' An unset directory falls back to the user's temp folder on every read.
            If _writeFilesDirectory Is Nothing Then
                Return My.Computer.FileSystem.SpecialDirectories.Temp
            Else
                Return _writeFilesDirectory
            End If
        End Get
        Set(ByVal Value As String)
            _writeFilesDirectory = Value
        End Set
    End Property
    '$$ Loads and array of files
    Public Sub LoadFiles(ByVal fileNames() As String)
        For Each fileName As String In fileNames
            LoadFile(fileName)
        Next
    End Sub
    Public Function LoadFile(ByVal fileName As String) As BlobItem
        'Create and add the blob item
        Dim bi As New BlobItem(fileName)
        bi.LoadFile(fileName)
        Me.Add(bi)
        Return bi
    End Function

    Public Function LoadFile(ByVal fileName As String, ByVal convertBMPtoPNG As Boolean) As BlobItem
        'Create and add the blob item
        Dim bi As New BlobItem(fileName)
        bi.LoadFile(fileName)
        'Test for convert bmp to png
        If convertBMPtoPNG AndAlso bi.Extension IsNot Nothing AndAlso bi.Extension.ToLower = "bmp" Then
            Dim ms As New System.IO.MemoryStream
            'Write to new stream to avoid strange pixels problem
            bi.WriteToStream(ms)
            ms.Position = 0
            ' The Bitmap reads from ms, and ms is not disposed here.
            Dim b As New System.Drawing.Bitmap(ms)
            Dim ms2 As System.IO.Stream = New System.IO.MemoryStream
            b.Save(ms2, System.Drawing.Imaging.ImageFormat.Png)
            b.Dispose()
            ' The PNG blob gets a new ID. The original bitmap blob is never added, so its ID
            ' is discarded.
            Dim bi2 As New BlobItem(ms2)
            bi2.Extension = "png"
            Me.Add(bi2)
            Return bi2
        Else
            Me.Add(bi)
            Return bi
        End If
    End Function
End Class
