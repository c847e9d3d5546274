''' <summary>
''' A step that carries a task status and chooses three-state display.
''' </summary>
Public Interface ITaskStatus

    Property Status() As TaskStatusEnum
    Function ThreeState() As Boolean

End Interface
