' Contract for an output provider that works on a PublishDocument. Callers start it through Go
' with loosely typed arguments, follow its progress through ProgressChanged, and can set Cancel.
' BeforeShowDialog relates to the optional dialog.
Imports System.ComponentModel

Public Interface IPublishProvider

    Event BeforeShowDialog(ByVal sender As Object, ByVal e As ShowDialogEventArgs)

    Property Document() As Publish.PublishDocument

    Property UseDialog() As Boolean

    Property ID As String

    Sub Go(ByVal args As Object())

    Event ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)

    Property Cancel() As Boolean

    Property WatermarkFooter As String

    Property LastNodeRendered As PublishNode

End Interface
