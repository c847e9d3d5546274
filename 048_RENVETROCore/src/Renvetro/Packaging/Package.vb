Imports System.IO
Imports Zip = System.IO.Packaging

Namespace Renvetro.Packaging

    ''' <summary>
    ''' A zip package of parts, kept by System.IO.Packaging. Part names are written without a
    ''' leading "/", as "Fenbetix.xml" or "VersionA/Fenbetix.xml"; a leading "/" is also taken.
    ''' </summary>
    Public Class Package

        Private Inner As Zip.Package
        ''' <summary>
        ''' A stream written to through a buffer, filled when the package is closed.
        ''' </summary>
        Private Target As Stream
        Private Buffer As MemoryStream

        Private Sub New(ByVal Inner As Zip.Package)
            Me.Inner = Inner
        End Sub

        ''' <summary>
        ''' Read opens an existing file; Write makes a new one in its place.
        ''' </summary>
        Public Shared Function Open(ByVal Path As String, ByVal Access As FileAccess) As Package
            Select Case Access
                Case FileAccess.Read
                    Return New Package(Zip.Package.Open(New MemoryStream(File.ReadAllBytes(Path)), FileMode.Open, FileAccess.Read))
                Case FileAccess.Write
                    Return New Package(Zip.Package.Open(Path, FileMode.Create, FileAccess.ReadWrite, FileShare.None))
                Case Else
                    Return New Package(Zip.Package.Open(Path, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None))
            End Select
        End Function

        ''' <summary>
        ''' Read takes the package from Stream; Write writes a new package to Stream on Close.
        ''' </summary>
        Public Shared Function Open(ByVal Stream As Stream, ByVal Access As FileAccess) As Package
            If Access = FileAccess.Read Then
                Return New Package(Zip.Package.Open(Stream, FileMode.Open, FileAccess.Read))
            End If
            Dim Buffer As New MemoryStream
            Dim Result As New Package(Zip.Package.Open(Buffer, FileMode.Create, FileAccess.ReadWrite))
            Result.Buffer = Buffer
            Result.Target = Stream
            Return Result
        End Function

        Private Shared Function ToPartUri(ByVal PartName As Uri) As Uri
            Dim Name As String = PartName.OriginalString.Replace("\"c, "/"c).TrimStart("/"c)
            Return Zip.PackUriHelper.CreatePartUri(New Uri(Name, UriKind.Relative))
        End Function

        Public Function PartExists(ByVal PartName As Uri) As Boolean
            Return Inner.PartExists(ToPartUri(PartName))
        End Function

        ''' <summary>
        ''' Nothing when the package has no such part.
        ''' </summary>
        Public Function GetPart(ByVal PartName As Uri) As PackagePart
            Dim PartUri As Uri = ToPartUri(PartName)
            If Not Inner.PartExists(PartUri) Then Return Nothing
            Return New PackagePart(Inner.GetPart(PartUri))
        End Function

        Public Function CreatePart(ByVal PartName As Uri, ByVal ContentType As String) As PackagePart
            Return New PackagePart(Inner.CreatePart(ToPartUri(PartName), ContentType, Zip.CompressionOption.Normal))
        End Function

        ''' <summary>
        ''' The names of the parts, unescaped and without a leading "/"; relationship parts are left
        ''' out.
        ''' </summary>
        Public ReadOnly Property Partnames() As List(Of String)
            Get
                Dim Names As New List(Of String)
                For Each Part As Zip.PackagePart In Inner.GetParts()
                    If Not Zip.PackUriHelper.IsRelationshipPartUri(Part.Uri) Then
                        Names.Add(Uri.UnescapeDataString(Part.Uri.OriginalString).TrimStart("/"c))
                    End If
                Next
                Return Names
            End Get
        End Property

        Public Sub Close()
            Inner.Close()
            If Target IsNot Nothing Then
                Buffer.WriteTo(Target)
                Target.Flush()
                Target = Nothing
            End If
        End Sub

    End Class

    Public Class PackagePart

        Private Inner As Zip.PackagePart

        Friend Sub New(ByVal Inner As Zip.PackagePart)
            Me.Inner = Inner
        End Sub

        Public Function GetStream() As Stream
            Return Inner.GetStream()
        End Function

    End Class

End Namespace
