''' <summary>
''' Task progress; NotApplicable is -1, so the remaining values count 0, 1 and 2.
''' </summary>
Public Enum TaskStatusEnum
    NotApplicable = -1
    NotStarted
    InProgress
    Complete
End Enum
