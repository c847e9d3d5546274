''' <summary>
''' A rule is anything that can be evaluated and carries a string ID.
''' </summary>
Public Interface IRule
    Inherits IEvaluate 'une regle pour être une regle doit pouvoir etre evaluer dans le MOTORE
    Property ID() As String
End Interface
