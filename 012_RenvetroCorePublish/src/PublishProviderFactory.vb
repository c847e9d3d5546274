Imports Renvetro.Publish
Imports Renvetro.Publish.AsposeWords
Imports Renvetro.Publish.PPT
Imports Renvetro.Publish.Component1


''' <summary>
''' Every call returns a new provider instance.
''' </summary>
Public Class PublishProviderFactory
  Implements IPublishProviderFactory

  ''' <summary>
  ''' Bitmap and JPEG export use separate provider classes, and neither is preceded by the shared
  ''' ComponentOne setup call.
  ''' </summary>
  Public Function CreateBitmapExportProvider() As IPublishProvider Implements IPublishProviderFactory.CreateBitmapExportProvider
    Return New BitmapExportProvider
  End Function

  Public Function CreateJpegExportProvider() As IPublishProvider Implements IPublishProviderFactory.CreateJpegExportProvider
    Return New JpegExportProvider()
  End Function

  Public Function CreatePdfExportProvider() As IPublishProvider Implements IPublishProviderFactory.CreatePdfExportProvider
    ' Every ComponentOne-based provider (PDF, preview, print, HTML) is created after this call.
    ' The Aspose, PowerPoint and image providers are created without it.
    C1PublishProvider.SetMeasurementDeviceToScreen()
    Return New C1PdfExportProvider
  End Function

  ''' <summary>
  ''' The setup call is repeated in each ComponentOne factory method rather than made once, so
  ''' callers may request these providers in any order and each one still follows it.
  ''' </summary>
  Public Function CreatePreviewProvider() As IPublishProvider Implements IPublishProviderFactory.CreatePreviewProvider
    C1PublishProvider.SetMeasurementDeviceToScreen()
    Return New C1PreviewProvider
  End Function

  Public Function CreatePrintProvider() As IPublishProvider Implements IPublishProviderFactory.CreatePrintProvider
    C1PublishProvider.SetMeasurementDeviceToScreen()
    Return New C1PrintProvider
  End Function

  ''' <summary>
  ''' RTF export goes through Aspose rather than ComponentOne, so it skips the setup call.
  ''' </summary>
  Public Function CreateRtfExportProvider() As IPublishProvider Implements IPublishProviderFactory.CreateRtfExportProvider
    Return New AsposeRTFExportProvider
  End Function

  Public Function CreateWordExportProvider() As IPublishProvider Implements IPublishProviderFactory.CreateWordExportProvider
    Return New AsposeWordExportProvider
  End Function

  Public Function CreateHtmlExportProvider() As IPublishProvider Implements IPublishProviderFactory.CreateHtmlExportProvider
    C1PublishProvider.SetMeasurementDeviceToScreen()
    Return New C1HTMLExportProvider
  End Function

  ''' <summary>
  ''' With no access modifier, this class member defaults to Public in Visual Basic, so it can be
  ''' called directly as well as through the interface.
  ''' </summary>
  Function CreatePPTExportProvider() As IPublishProvider Implements IPublishProviderFactory.CreatePPTExportProvider
    Return New PptExportProvider
  End Function

  ''' <summary>
  ''' DOCX output has its own Aspose provider, separate from the one returned for Word export above.
  ''' </summary>
  Function CreateWordDocXExportProvider() As IPublishProvider Implements IPublishProviderFactory.CreateWordDocXExportProvider
    Return New AsposeWordDocxExportProvider
  End Function
End Class
