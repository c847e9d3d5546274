''' <summary>
''' A business industry of a funder: its NAIC code and description. Two entries with the same code
''' and description are equal, so lists find them with Contains.
''' </summary>
Public Class Industry

  Public Naic As String
  Public Description As String

  Public Sub New(Naic As String, Description As String)
    Me.Naic = Naic
    Me.Description = Description
  End Sub

  Public Overrides Function Equals(obj As Object) As Boolean
    Dim Other As Industry = TryCast(obj, Industry)
    If Other Is Nothing Then Return False
    Return String.Equals(Naic, Other.Naic) AndAlso String.Equals(Description, Other.Description)
  End Function

  Public Overrides Function GetHashCode() As Integer
    Return (If(Naic, String.Empty) & ControlChars.Tab & If(Description, String.Empty)).GetHashCode()
  End Function

  Public Overrides Function ToString() As String
    Return Description
  End Function

End Class
