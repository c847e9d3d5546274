''' <summary>
''' An <see cref="ISimpleFact"></see> whose Value can change while the program runs, as a setting
''' or a plan item does. <see cref="IFact"></see> builds on it.
''' </summary>
<CLSCompliant(True)> _
Public Interface IVariableFact
    Inherits ISimpleFact

End Interface
