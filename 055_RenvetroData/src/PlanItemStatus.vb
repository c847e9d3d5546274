' Progress states of a plan item; NotApplicable is -1.
Option Strict On
<CLSCompliant(True)> _
Public Enum PlanItemStatus
    NotApplicable = -1
    NotStarted
    InProgress
    Completed
End Enum
