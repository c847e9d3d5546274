' Declares an empty class with no members, state or behavior.
Imports Renvetro.Tables
Public Class RangeItemWrapper

End Class
