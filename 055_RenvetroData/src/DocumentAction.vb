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
    ''' <summary>
    ''' A workbook document has loaded its content.
    ''' </summary>
    AfterLoad = 2

    BeforeSave = 10
    AfterSave = 20

    BeforeClose = 30
    AfterClose = 31

    ''' <summary>
    ''' The workbook document's own notices: before and after save and close, and when its
    ''' formulas need recalculating.
    ''' </summary>
    DocumentSave = 40
    DocumentSaved = 41
    DocumentClose = 42
    DocumentClosed = 43
    DocumentNeedsReCalc = 44


    AfterOpenDocument = 50

End Enum
