''' <summary>
''' Titles hold keyed Title lists of Text choices, each made of an optional If condition and Data.
''' </summary>
Public Class Titles
    Inherits List(Of Title)
End Class
Public Class Title
    Inherits List(Of Text)
    Public Key As String
End Class
<System.ComponentModel.DefaultProperty("Data")> _
Public Class Text
    Public [If] As String
    Public Data As String
End Class
