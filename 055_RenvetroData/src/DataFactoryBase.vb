''' <summary>
''' Base for factories that turn a configuration XML string into an item collection.
''' </summary>
Public MustInherit Class DataFactoryBase

    Public MustOverride Function GetDataItemCollection(configXML As String) As IDataItemCollection

End Class
