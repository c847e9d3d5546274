' Service locator that resolves a string key to a type in one assembly, matched by simple class
' name. It returns a XamlishReader built over a TypeActivator for that type. Readers are cached
' per key, so repeated lookups return the same reader instance.
Imports Renvetro.Core
Imports Renvetro.Xamlish
Imports Renvetro.ServiceLocator
Public Class TypeLocator
    Implements IServiceLocator


    ''' <summary>
    ''' Must be set before GetService is called with a string key, since the lookup scans this
    ''' assembly's types.
    ''' </summary>
    Public Assembly As Reflection.Assembly '重要
    ''' <summary>
    ''' RefKey/ServiceName -> Class/Template
    ''' </summary>
    ''' <remarks></remarks>
    Dim Cache As New Dictionary(Of String, XamlishReader)

    Public Sub New()

    End Sub

    Sub New(ByVal Assembly As Reflection.Assembly)
        Me.Assembly = Assembly

    End Sub
    '在服务组件源里，定位服务组件，推断服务组件与Configuration无关，也不一定是SINGLETON
    'Key : ClassName or xxxURN
    'Value:Class / page/featureAddonControl?

    Public Function GetService(ByVal Key As Object) As Object Implements IServiceLocator.GetService
        If TypeOf Key Is String Then
            'RefKey=RefKey

            Dim sKey As String = CType(Key, String)
            If Cache.ContainsKey(sKey) Then Return Cache(sKey)

            Dim FoundType As Type
            ' Only Type.Name is compared, without namespace, so the first type enumerated with
            ' that name wins. Names that are not found are not cached, so each miss rescans the
            ' assembly.
            For Each v As Type In Assembly.GetTypes
                If v.Name = sKey Then
                    FoundType = v
                    Dim x As New XamlishReader(New TypeActivator(FoundType))
                    Cache.Add(sKey, x)
                    Return x
                End If
            Next


        End If
        ' Non-string keys and names with no matching type both give Nothing.
        Return Nothing
    End Function

End Class
