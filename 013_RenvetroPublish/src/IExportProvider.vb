' Publish provider contract that adds an Export call taking a file name.
Imports System.Drawing.Printing

Public Interface IExportProvider : Inherits IPublishProvider

    Sub Export(ByVal fileName As String)

End Interface
