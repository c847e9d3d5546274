' Keeps a list of named facts and swaps resource stores and service locators in and out as each
' fact's value changes. Callers register candidate store lists per fact id and value with
' AddReserves, and get facts through GetFact, which subscribes to every fact it creates. When a
' fact's Value changes, whatever was loaded for that id is removed from the shared Resources and
' ServiceLocators. The reserve matching the new value, if any, is then inserted at the front of
' both. Dispose detaches the change handler again.
Imports Renvetro.Core
Imports Renvetro.Fact
Imports Renvetro.Resources
Imports Renvetro.Collections
Imports Renvetro.Factory
Imports Renvetro.ServiceLocator
Imports System.Xml
Imports System.ComponentModel

Public Class ResourceSets
    Inherits List(Of ISimpleFact)
    Implements IGetFact
    Implements IDisposable

    Dim Factory As IFactory
    Dim Resources As Renvetro.Resources.Resources
    Dim ServiceLocators As ServiceLocators
    ''' <summary>
    ''' Both dictionaries are keyed by fact id and keep the exact objects inserted into the shared
    ''' collections, so UnloadResources can remove them by reference.
    ''' </summary>
    Dim ServiceLocatorSets As New Dictionary(Of String, IServiceLocator)
    Dim CurrentResourceSets As New Dictionary(Of String, List(Of IResourceStore))

    Sub New(ByVal Resources As Renvetro.Resources.Resources, ByVal ServiceLocators As ServiceLocators, ByVal Factory As IFactory)
        Me.Factory = Factory
        Me.Resources = Resources
        Me.ServiceLocators = ServiceLocators
    End Sub

    Private Sub UnloadResources(ByVal Key As String)

        If CurrentResourceSets.ContainsKey(Key) Then
            Resources.Remove(CurrentResourceSets(Key))
            CurrentResourceSets.Remove(Key)

            ServiceLocators.Remove(ServiceLocatorSets(Key))
            ServiceLocatorSets.Remove(Key)
        End If
    End Sub

    ''' <summary>
    ''' Dictionary.Add throws on a duplicate key, so a key must be unloaded before it is loaded
    ''' again; FactChanged always calls UnloadResources first.
    ''' </summary>
    Sub AddResources(ByVal Key As String, ByVal ResourceSet As List(Of IResourceStore))
        Resources.Insert(0, ResourceSet)
        CurrentResourceSets.Add(Key, ResourceSet)

        Dim LocaleServiceLocator As New ServiceLocators   '服务定位器
        ServiceLocators.Insert(0, LocaleServiceLocator)



        For Each Resource As IResourceStore In ResourceSet
            If TypeOf Resource Is ResourceStore_Assembly Then
                LocaleServiceLocator.Add(New TypeLocator(CType(Resource, ResourceStore_Assembly).Source))
            End If

            If Resource.Exists("Services.xml") Then
                Using stream = Resource.GetStream("Services.xml"), reader = System.Xml.XmlReader.Create(stream)
                    'Loading Services.xml
                    Dim r As IServiceLocator = Factory.GetObject(reader)

                    ' Inserting at Count - 1 puts the Services.xml locator just before the last
                    ' entry. For an assembly store, that entry is the TypeLocator added one step
                    ' earlier, so the XML-defined services come ahead of type lookup.
                    LocaleServiceLocator.Insert(LocaleServiceLocator.Count - 1, r)
                End Using
            End If
        Next

        ServiceLocatorSets.Add(Key, LocaleServiceLocator)

    End Sub

    '切换环境时，可能会一并有许多的变化，所以，和环境有关的必须放在一个石子圈子里
    Dim Reserves As New Dictionary(Of String, Dictionary(Of Object, List(Of IResourceStore)))

    '-> MediaType "Screen" : 

    Public Function GetFact(ByVal ID As String) As ISimpleFact Implements IGetFact.GetFact

        '先检查有没有

        For Each fact As ISimpleFact In Me
            If fact.ID = ID Then Return fact
        Next

        ' An unknown id creates a fact with a Nothing value and subscribes to it, so setting its
        ' Value later triggers a resource switch.
        Dim v As New StaticFact(ID, Nothing)
        AddHandler v.PropertyChanged, AddressOf FactChanged
        Add(v) '建立新的
        Return v
    End Function

    Private Sub FactChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        If e.PropertyName = "Value" Then
            Dim fact As ISimpleFact = sender
            Dim Key As String = fact.ID
            ' Unloading happens on every Value change, so a value of Nothing or one with no
            ' reserve leaves the id with nothing loaded.
            UnloadResources(Key)

            Dim Value = fact.Value
            Debug.Print("切换Fact {0}，为{1}", Key, Value)

            If Value IsNot Nothing AndAlso Reserves.ContainsKey(Key) Then
                Dim rd = Reserves(Key)

                ' Values are matched with the dictionary's default equality, so the new value must
                ' equal the registered one, not merely print the same.
                If rd.ContainsKey(Value) Then
                    '-------------------切换资料-----------------------------
                    AddResources(Key, rd(Value))
                End If
            End If
        End If
    End Sub

    Public Sub AddReserves(ByVal Key As String, ByVal Value As Object, ByVal Stores As List(Of IResourceStore))  '保留
        If Not Reserves.ContainsKey(Key) Then
            Reserves.Add(Key, New Dictionary(Of Object, List(Of IResourceStore)))
        End If
        ' Registering the same value twice for one key throws, because Dictionary.Add rejects
        ' duplicates.
        Reserves(Key).Add(Value, Stores)
    End Sub

    Public Sub AddReserves(ByVal Key As String, ByVal Value As Object, ByVal Store As IResourceStore)
        '保留
        Dim v As New List(Of IResourceStore)
        v.Add(Store)
        AddReserves(Key, Value, v)
    End Sub

    Public Sub RemoveReserves(ByVal Key As String, ByVal Value As Object)
        If Reserves.ContainsKey(Key) Then
            Dim v = Reserves(Key)
            If v.ContainsKey(Value) Then
                v.Remove(Value)
            End If
            ' Only the value entry is removed; the key's inner dictionary stays in Reserves even
            ' when it becomes empty.
            v = Nothing
        End If
    End Sub


#Region "IDisposable Support"
    Private disposedValue As Boolean ' 检测冗余的调用

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                For Each v In Me
                    If TypeOf v Is INotifyPropertyChanged Then
                        RemoveHandler CType(v, INotifyPropertyChanged).PropertyChanged, AddressOf FactChanged
                    End If
                Next
            End If

        End If
        ' Set outside the disposing check, so any later call does nothing, whatever its argument.
        Me.disposedValue = True
    End Sub


    ' Visual Basic 添加此代码的目的是正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 请勿更改此代码。将清理代码放入上面的 Dispose(disposing As Boolean) 中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
