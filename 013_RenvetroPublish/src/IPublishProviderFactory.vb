''' <summary>
''' Creates one IPublishProvider for each output target: bitmap, JPEG, PDF, RTF, HTML, PPT, Word,
''' WordDocX, print and preview. Callers choose a format through these methods without depending on
''' the concrete provider class behind it.
''' </summary>
Public Interface IPublishProviderFactory

    Function CreateBitmapExportProvider() As IPublishProvider

    Function CreateJpegExportProvider() As IPublishProvider

    Function CreatePdfExportProvider() As IPublishProvider

    Function CreateRtfExportProvider() As IPublishProvider

    Function CreateHtmlExportProvider() As IPublishProvider

    Function CreatePPTExportProvider() As IPublishProvider

    Function CreateWordExportProvider() As IPublishProvider

    Function CreateWordDocXExportProvider() As IPublishProvider

    Function CreatePrintProvider() As IPublishProvider

    Function CreatePreviewProvider() As IPublishProvider

End Interface
