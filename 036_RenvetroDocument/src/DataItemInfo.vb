''' <summary>
''' Holds the groups and the flat set of types, both keyed by Id.
''' </summary>
Public Class DataItemInfo
    Public DataGroups As Renvetro.Document.DataGroups
    Public DataTypes As Renvetro.Document.DataTypes
End Class
