' Resolves a key/value pair to resource ids in two lookups, and separately turns assembly names
' into resource stores. ResourceSetInstructions maps each key to a Groups that maps values to
' group names. Groups then maps each of those group names to resource ids.
Imports Renvetro.Fact

Public Class ResourceGroups

    Public Groups As Renvetro.Core.Groups

    'Key Value -> "Subject" "Math"
    Public ResourceSetInstructions As SuperGroups

    Public Function GetResourceSet(ByVal Key As String, ByVal Value As String) As List(Of String)

        Dim groupsInResourceIds = New List(Of String)
        Dim groupsInResourceKeyValue As Renvetro.Core.Groups = ResourceSetInstructions.Item(Key)

        ' An unknown value yields an empty list rather than an error. A known value concatenates
        ' the ids of its groups in the order the groups are listed.
        If groupsInResourceKeyValue.ContainsKey(Value) Then
            For Each groupName As String In groupsInResourceKeyValue.Item(Value)
                For Each a As String In Groups.Item(groupName)
                    groupsInResourceIds.Add(a)
                Next
            Next
        End If

        Return groupsInResourceIds
    End Function

    ''' <summary>
    ''' Loads each named assembly with Assembly.Load and wraps it in a ResourceStore_Assembly,
    ''' keeping argument order; a name that fails to load stops the whole call.
    ''' </summary>
    Public Shared Function GetResourceSet(ParamArray ByVal ResourceAssemblies() As String) As List(Of Renvetro.Resources.IResourceStore)
        Dim ResourceGroup As New List(Of Renvetro.Resources.IResourceStore)
        Dim a As Reflection.Assembly
        For Each ResourceAssembly In ResourceAssemblies

            a = Reflection.Assembly.Load(ResourceAssembly)
            Dim a1 As Renvetro.Resources.IResourceStore = New Renvetro.Resources.ResourceStore_Assembly(a)
            ResourceGroup.Add(a1)
        Next
        Return ResourceGroup
    End Function
End Class
