Imports Renvetro.Data
Imports Renvetro.Packaging
Imports System.IO

Public Class HybridPlanDocument
    Inherits PlanDocument
    Implements IArchive
    Implements ICloneable

    ''' <summary>
    ''' These are the part names at the package root. Archived copies read the same names under
    ''' their key.
    ''' </summary>
    Protected Const Uri_Fenbetix As String = "Fenbetix.xml"
    Protected Const Uri_Workbook As String = "Workbook.xls"

    ''' <summary>
    ''' Additional Versions stored on the Key (usually Scenario Name in form {VersionA/Fenbetix.xml} {plan/workbook.xls}
    ''' </summary>
    Protected Archives As New Dictionary(Of String, HybridPlanDocument) 'Stores all the PlanDocuments inside of this document.

#Region " Saving "

    Private Sub SaveIt(ByVal pack As Package, ByVal Document As Data.IDocument, ByVal UriString As String, ByVal ContentType As String)
        Dim uri As Uri
        Dim dataPart As PackagePart
        Dim stream As Stream

        uri = New Uri(UriString, UriKind.Relative)
        dataPart = pack.CreatePart(uri, ContentType)
        stream = dataPart.GetStream()
        Document.Save(stream)
        stream.Flush()
        stream.Close()

    End Sub

    Private Sub ArchiveTo(ByVal pack As Package, ByVal Key As String)

        ' An archive's plan data and its workbook, with the archive's figures, are written
        ' under its key.
        SaveIt(pack, DataDocument, Key & "\" & Uri_Fenbetix, "application/xml")
        If Not SpreadsheetDocument Is Nothing Then SaveIt(pack, SpreadsheetDocument, Key & "\" & Uri_Workbook, "application/excel")

    End Sub

    Public Overrides Sub Save(ByVal Filename As String)
        TableDataManager.WorkbookSaveTableDataOptimized()
        Dim Pack As Package = Package.Open(Filename, FileAccess.Write)
        Try
            SaveToPackage(Pack)
        Finally
            ' Closing in Finally releases the file even when a part fails to write.
            Pack.Close()
        End Try
    End Sub

    Private Sub SaveToPackage(ByVal Pack As Package)

        SaveIt(Pack, DataDocument, Uri_Fenbetix, "application/xml")
        ' The workbook part is optional. A document with no SpreadsheetDocument saves plan
        ' data only.
        If Not SpreadsheetDocument Is Nothing Then SaveIt(Pack, SpreadsheetDocument, Uri_Workbook, "application/excel")

        Dim Entry As KeyValuePair(Of String, HybridPlanDocument)
        For Each Entry In Archives
            Entry.Value.ArchiveTo(Pack, Entry.Key)
        Next

    End Sub

    Public Overrides Sub Save(ByVal Stream As System.IO.Stream)
        TableDataManager.WorkbookSaveTableDataOptimized()
        Dim Pack As Package = Package.Open(Stream, FileAccess.Write)
        Try
            SaveToPackage(Pack)
        Finally
            Pack.Close()
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Generic Stream Manipulation.
    ''' </summary>
    Protected Shared Sub CopyStream(ByVal Source As Stream, ByVal Dest As Stream)
        Dim bufferLength As Integer = 1024
        ' The buffer is read in 1024-byte chunks until Read returns 0. A 2500-byte stream, for
        ' example, takes reads of 1024, 1024 and 452. Neither stream is rewound or closed.
        Dim buffer(bufferLength - 1) As Byte

        While (True)
            Dim bytesRead As Integer = Source.Read(buffer, 0, bufferLength)
            If (bytesRead = 0) Then Exit While
            Dest.Write(buffer, 0, bytesRead)
        End While
    End Sub

    ''' <summary>
    ''' When this Document is Saved, it's current state is copied into the new one under the given
    ''' Key.
    ''' </summary>
    ''' <param name="Key">Usually the name of the Scenario such as "VersionA".</param>
    Public Sub Archive(ByVal Key As String) Implements IArchive.Archive
        Dim Plan As HybridPlanDocument
        ' Clone saves to a temp file and reopens it, so the copy carries its own Archives.
        ' These are cleared to stop archives nesting inside archives.
        Plan = Clone() 'Essentially, "Save As" into memory.
        Plan.Archives.Clear() 'Remove all Archive references.
        ' Dictionary.Add throws ArgumentException if Key is already archived.
        Archives.Add(Key, Plan) 'Add a whole new document to our self so they all move together.
    End Sub

    ''' <summary>
    ''' Indicates if the given Archived document exists.
    ''' </summary>
    ''' <param name="Key">The Archived document name to check.</param>
    Public Overridable Function ArchiveExists(ByVal Key As String) As Boolean Implements IArchive.ArchiveExists
        Return Archives.ContainsKey(Key)
    End Function

    Public Overridable Function GetArchive(ByVal Key As String) As IDocument Implements IArchive.GetArchive
        ' An unknown key throws KeyNotFoundException, so check ArchiveExists first.
        Return Archives(Key)
    End Function

    ''' <summary>
    ''' Creates a copy of this document in a new PackagedPlanDocument.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim tempSource As String
        tempSource = My.Computer.FileSystem.GetTempFileName()
        Save(tempSource)
        Try
            ' The copy is always a PackagedPlanDocument, whatever type this instance is.
            Dim tempDestination As New PackagedPlanDocument
            tempDestination.Open(tempSource, True)
            Return tempDestination
        Finally
            My.Computer.FileSystem.DeleteFile(tempSource)
        End Try
    End Function

    Public Overridable Function GetArchiveKeys() As List(Of String) Implements IArchive.GetArchiveKeys
        Dim FileNames As New List(Of String)
        Dim Key As String
        For Each Key In Archives.Keys
            FileNames.Add(Key)
        Next
        Return FileNames
    End Function

End Class
