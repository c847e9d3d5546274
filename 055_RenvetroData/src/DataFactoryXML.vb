' Builds item collections through reflection: a generic collection type found by name is closed
' over an item type chosen at run time, then constructed with the caller's identifiers and XML
' group element. Data and setting collections differ only in the type name and the constructor
' arguments.
Imports System.Xml

Public Class DataFactoryXML
    Inherits DataFactoryBase

    Public Overrides Function GetDataItemCollection(configXML As String) As IDataItemCollection

        Return Nothing

    End Function

    Public Overloads Function GetDataItemCollection(id As String, baseName As String, typeIDataItem As Type, xmlGroupElement As XmlElement) As IDataItemCollection
        ' Type.GetType with no assembly name searches only the calling assembly and the core
        ' library, and returns Nothing when the name isn't found there.
        Dim dictype As Type = Type.GetType("Renvetro.Data.DataItemCollectionXML`1")
        Dim generics() As Type = New Type() {typeIDataItem}
        Dim constructedtype As Type = dictype.MakeGenericType(generics)


        ' These must match, in order and type, a constructor of the closed type, or CreateInstance
        ' throws MissingMethodException.
        Dim args() As Object = New Object() {id, baseName, xmlGroupElement}

        Dim dic As IDataItemCollection = DirectCast(Activator.CreateInstance(constructedtype, args), IDataItemCollection)

        Return dic

    End Function

    Public Function GetSettingItemCollection(id As String,
                                             groupName As String,
                                             baseName As String,
                                             typeSettingItem As Type,
                                             xmlGroupElement As XmlElement) As IDataItemCollection

        Dim dictype As Type = Type.GetType("Renvetro.Data.SettingItemCollectionXML`1")
        Dim generics() As Type = New Type() {typeSettingItem}
        Dim constructedtype As Type = dictype.MakeGenericType(generics)


        ' groupName sits second here, so the setting collection needs a four-argument constructor
        ' in this order.
        Dim args() As Object = New Object() {id, groupName, baseName, xmlGroupElement}

        Dim dic As ISettingItemCollection = DirectCast(Activator.CreateInstance(constructedtype, args), ISettingItemCollection)

        Return dic

    End Function

    Public Overridable Sub InitializeExpertModel()



    End Sub
    Public Overridable Sub InitializeOutlines()


    End Sub
End Class
