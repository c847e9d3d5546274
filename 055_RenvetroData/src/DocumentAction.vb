Public Enum DocumentAction
    ''' <summary>
    ''' Unknown is 0, the value of an unset field; the others have fixed values.
    ''' </summary>
    Unknown

    'before and after open don't have a goo use case 
    '      since before open, until after open we have no
    '      object model. Perhaps for the future if we open
    '      Some opject model outside the application.

    AfterOpen = 1

    BeforeSave = 10
    AfterSave = 20

    BeforeClose = 30
    AfterClose = 31


    AfterOpenDocument = 50

End Enum
