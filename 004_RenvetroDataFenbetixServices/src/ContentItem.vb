' Markup extension resolving to the data item under Key in the content model's data groups, looked
' up with a False flag.
Imports Renvetro.Data
Imports Renvetro.Xamlish

Public Class ContentItem
    Implements Renvetro.Xamlish.IMarkupExtension

    Public Key As String
    Public ContentModel As Renvetro.Data.ContentModel

    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        Return ContentModel.Data.DataGroups.GetDataItem(Key, False)

    End Function
End Class
