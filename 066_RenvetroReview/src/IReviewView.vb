''' <summary>
''' Contract for a view that is initialised with a success flag.
''' </summary>
Public Interface IReviewView
    Sub Init(Success As Boolean)

End Interface
