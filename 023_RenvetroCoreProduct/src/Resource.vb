' Markup extension that returns one string resource. The constructor splits the id at its last
' slash: for example, "Strings/Title" in an assembly named App gives the base name "App.Strings"
' and the entry "Title". ProvideValue then looks that entry up.
Imports System.Resources
Imports System.Reflection

Imports Renvetro.Resources
Imports Renvetro.Xamlish


Public Class Resource
    Implements IMarkupExtension

    Public RM As ResourceManager

    Public Resourcename As String

    Sub New(ByVal Assembly As Assembly, ByVal ResourceId As String)
        Dim AN As New AssemblyName(Assembly.FullName)

        ' An id without a slash gives LastIndexOf -1, and the Substring call then throws.
        Dim G As String = ResourceId.Substring(0, ResourceId.LastIndexOf("/"))
        Me.Resourcename = ResourceId.Substring(G.Length + 1)

        RM = New ResourceManager(AN.Name & "." & G, Assembly)

    End Sub

    Public Function ProvideValue() As Object Implements IMarkupExtension.ProvideValue
        Return RM.GetString(Resourcename)
    End Function
End Class
