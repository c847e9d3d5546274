Imports System.ComponentModel

''' <summary>
''' A fact whose Value is edited between BeginEdit and EndEdit, or given up with CancelEdit.
''' </summary>
<CLSCompliant(True)> _
Public Interface IValue
    Inherits IVariableFact, IEditableObject

End Interface
