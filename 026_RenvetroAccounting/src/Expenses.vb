' An entry type for expenses, using Expenses as its XML root name.
Imports System.Xml.Serialization

<XmlRoot("Expenses")> _
Public Class Expenses

    Inherits EntryBase

End Class
