' Writes Value into setting SettingID of group GroupID, and adds and saves it if the group lacks
' it. An existing setting is overwritten in three cases: it is not a SettingItemQualify,
' AlwaysOverwrite is set (the default), or it is a qualifying setting the user has not modified.
Imports Renvetro.Data

<System.ComponentModel.DefaultProperty("Value")> _
Public Class UpdateSetting
    Implements Renvetro.Document.IDocumentAction

    Public GroupID As String
    Public SettingID As String
    Public Value As Object
    Public AlwaysOverwrite As Boolean = True

    Public Sub Run(ByVal DocumentInfo As Renvetro.Document.DocumentEventArgs) Implements Renvetro.Document.IDocumentAction.Run
        Dim group As Renvetro.Data.ISettingItemCollection = DocumentInfo.Document.ContentModel.Data.SettingGroups.Item(Me.GroupID)
        If group.Contains(Me.SettingID) = False Then
            ' The new setting is saved right after Add; no type conversion is applied to Value
            ' here.
            With group.Add(Me.SettingID, Value)
                .Save()
            End With
        ElseIf TypeOf (group.Item(Me.SettingID)) Is Renvetro.Data.SettingItemQualify = False OrElse AlwaysOverwrite OrElse CType(group.Item(Me.SettingID), Renvetro.Data.SettingItemQualify).IsModified = False Then
            Dim setting As Renvetro.Data.SettingItem = group.Item(Me.SettingID)
            ' A string sent to a Boolean setting is parsed as an integer first: "0" gives False
            ' and any other integer gives True. Text such as "true" makes Integer.Parse throw
            ' FormatException.
            If TypeOf CType(setting, Renvetro.Data.NameValueItem).Value Is Boolean AndAlso TypeOf Value Is String Then
                CType(setting, Renvetro.Data.NameValueItem).Value = System.Convert.ToBoolean(Integer.Parse(DirectCast(Value, String)))
            Else
                CType(setting, Renvetro.Data.NameValueItem).Value = Value
            End If
            setting.Save()
            setting = Nothing
        End If
        group = Nothing
    End Sub
End Class
