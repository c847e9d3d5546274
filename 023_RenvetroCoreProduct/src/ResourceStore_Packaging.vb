' Resource store over a package. Each urn is treated as a part name rooted at "/", so
' "Services.xml" becomes the part "/Services.xml". Exists and GetStream look that part up. URL
' lookups are not supported: GetUrl returns Nothing and UrlExists returns False.
Imports Renvetro.Core
Imports Renvetro.Packaging
Imports Renvetro.Fact
Imports Renvetro.Resources
Imports Renvetro.Events
Imports System.IO
Public Class ResourceStore_Packaging
    Implements IResourceStore

    Public Package As Package
    Sub New(Package As Package)
        Me.Package = Package
    End Sub

    Public Function Exists(Urn As String) As Boolean Implements IResourceStore.Exists
        Return Package.PartExists(New Uri("/" & Urn, UriKind.Relative))
    End Function


    Public Function GetStream(Urn As String) As Stream Implements IResourceStore.GetStream
        Dim Part As PackagePart = Package.GetPart(New Uri("/" & Urn, UriKind.Relative))

        ' A part that GetPart returns as Nothing surfaces as ResourceUrnNotFoundException carrying
        ' the original urn.
        If Part IsNot Nothing Then
            Return Part.GetStream
        Else
            Throw New ResourceUrnNotFoundException(Urn)
        End If

    End Function

    Public Function GetUrl(Urn As String) As String Implements IResourceStore.GetUrl
        Return Nothing
    End Function

    Public Function UrlExists(Urn As String) As Boolean Implements IResourceStore.UrlExists
        Return False
    End Function
End Class
