' Exception for a failed document open with a fixed message; the Boolean constructor runs the
' parameterless one, then records IsLegacy.
Imports Renvetro.Data

Public Class DocumentOpeningError
    Inherits System.ApplicationException

    Public IsLegacy As Boolean = False

    Public Sub New()
        MyBase.New("Error opening document")
    End Sub

    Public Sub New(ByVal Legacy As Boolean)
        MyClass.New()

        IsLegacy = Legacy
    End Sub
End Class
