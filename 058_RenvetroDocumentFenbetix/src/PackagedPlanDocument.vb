Imports Renvetro.Data
Imports Renvetro.Packaging
Imports Renvetro.Data.Fenbetix
Imports System.IO

''' <summary>
''' A PlanDocument that stores all of it's data inside of a ZipPackage.
''' Model Version 2.0
''' </summary>
Public Class PackagedPlanDocument
    Inherits HybridPlanDocument

    ''' <summary>
    ''' Soft Open (Base Plan Only)
    ''' Called once a new Document has been successfully opened and before the Full Open is called.
    ''' </summary>
    Public Overrides Sub FinishSoftOpen(ByVal Filename As String, ByVal Instructions As List(Of IDelayedInstruction))
        MyBase.FinishSoftOpen(Filename, Instructions)

        Dim Pack As Package = Package.Open(Filename, FileAccess.Read)
        Try
            Dim PartName As String
            For Each PartName In Pack.Partnames
                Dim key As String = GetKey(PartName)
                ' Root parts give an empty key and are skipped. The parts inside a folder are
                ' read as one archive of that key, and each archive reopens the same file while
                ' this package is still open for reading.
                If Not String.IsNullOrEmpty(key) AndAlso Not Archives.ContainsKey(key) Then
                    Dim Archive As New PackagedPlanDocument
                    Archive.FromArchive(Filename, key)
                    Archives.Add(key, Archive)
                End If
            Next

        Finally
            Pack.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Soft Open (Base Plan Only)
    ''' </summary>
    Public Overrides Sub SoftStartNew(ByVal Filename As String)
        ' An empty name starts a blank plan through the base class without opening any
        ' package.
        If String.IsNullOrEmpty(Filename) Then
            MyBase.SoftStartNew(Filename)
        Else
            TemplateFilename = Filename
            Dim Pack As Package = Package.Open(Filename, FileAccess.Read)
            Try
                Dim dataPart As PackagePart = Pack.GetPart(New Uri(Uri_Fenbetix, UriKind.Relative))
                FenbeTixModel = New FenbeTixModel
                Dim DataStream As Stream = dataPart.GetStream
                Try
                    ' A Nothing result is turned into DocumentOpeningError, and the stream and
                    ' package are still closed by the Finally blocks.
                    If FenbeTixModel.OpenDocument(DataStream, False) Is Nothing Then
                        Throw New DocumentOpeningError
                    End If
                Finally
                    DataStream.Close()
                End Try
            Finally
                Pack.Close()
            End Try
        End If
    End Sub

    Public Overrides Sub SoftOpen(ByVal Filename As String, Optional ByVal FullHydration As Boolean = False)
        Try
            Dim Pack As Package = Package.Open(Filename, FileAccess.Read)
            Try
                Dim dataPart As PackagePart = Pack.GetPart(New Uri(Uri_Fenbetix, UriKind.Relative))
                FenbeTixModel = New FenbeTixModel
                Dim DataStream As Stream = dataPart.GetStream
                Try
                    If FenbeTixModel.OpenDocument(DataStream, FullHydration) Is Nothing Then
                        Throw New DocumentOpeningError
                    End If
                Finally
                    DataStream.Close()
                End Try
            Finally
                Pack.Close()
            End Try
        Catch ex As Exception
            ' Any failure, including a missing file or part, reaches the caller only as
            ' DocumentOpeningError.
            Throw New DocumentOpeningError
        End Try

    End Sub

    Protected Overloads Overrides Function OpenWorkbook(ByVal Filename As String) As Data.IDocument
        Dim Pack As Package = Package.Open(Filename, FileAccess.Read)
        Try
            Dim dataPart As PackagePart = Pack.GetPart(New Uri(Uri_Workbook, UriKind.Relative))
            ' The workbook is copied into memory so that it can still be read after the
            ' package is closed in Finally.
            Dim WorkbookStream As New MemoryStream
            Dim PartStream As Stream = dataPart.GetStream
            Try
                CopyStream(PartStream, WorkbookStream)
            Finally
                PartStream.Close()
            End Try
            Return FenbeTixModel.OpenDocument(WorkbookStream)
        Catch ex As Exception
            ' Any failure, including a package with no workbook part, returns Nothing rather
            ' than throwing.
            Return Nothing
        Finally
            Pack.Close()
        End Try
    End Function

    Private Sub FromArchive(ByVal Filename As String, ByVal Key As String)
        Dim Pack As Package = Package.Open(Filename, FileAccess.Read)
        Try

            Dim dataPart As PackagePart

            'Read in the Fenbetix. This should be a complete Plan Document.
            dataPart = Pack.GetPart(New Uri(Key & "/Fenbetix.xml", UriKind.Relative))
            FenbeTixModel = New FenbeTixModel
            FenbeTixModel.OpenDocument(dataPart.GetStream)

            dataPart = Pack.GetPart(New Uri(Key & "/Workbook.xls", UriKind.Relative))
            ' The workbook part is optional in an archive. Only its plan data is required. With
            ' it the archive is set up as an opened plan, so it can be saved again.
            If Not dataPart Is Nothing Then
                Dim WorkbookStream As New MemoryStream
                CopyStream(dataPart.GetStream, WorkbookStream)
                FenbeTixModel.Documents.DocTypes.Add(GetType(Renvetro.Tables.SSGear.XLSDocument))
                PostInitDocument(FenbeTixModel.OpenDocument(WorkbookStream))
            End If

        Finally
            Pack.Close()
        End Try
    End Sub

    Private Shared Function GetKey(ByVal Key As String) As String
        ' Only text before the first '/' counts as a key. "VersionA/Fenbetix.xml" gives
        ' "VersionA", while "Fenbetix.xml" and "/Fenbetix.xml" both give an empty string.
        Dim Index As Integer = Key.IndexOf("/"c)
        If Index > 0 Then
            Return Key.Substring(0, Index)
        Else
            Return String.Empty
        End If
    End Function

End Class
