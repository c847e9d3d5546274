' Actions on a data item, numbered in bands: editing 0–6, handlers 10–11, save-if-present 21,
' cache 30–31, optimized save 101, refresh 200, after-change steps 400–403.
Option Strict On
<CLSCompliant(True)> _
Public Enum UpdateDataItemAction
    Unknown
    Save
    Remove
    BeginEdit
    CancelEdit
    Revert = 5
    HideEdit = 6
    AddHandlerNotifyFactChanged = 10
    RemoveHandlerNotifyFactChanged = 11
    SaveIfPresent = 21

    AddToCache = 30
    RemoveFromCache = 31

    SaveOptimized = 101

    RefreshFromDataStore = 200

    AfterInsert = 400
    AfterDelete = 401
    AfterMove = 402
    AfterReturn = 403
End Enum
