' Common base for providers that publish a document to a file or a stream. Go reads its target
' from the second slot of the argument array: a String picks file export, a Stream picks stream
' export, and any other value exports nothing. When UseDialog is set and a file name was given, a
' save dialog seeded with DefaultExt, FileName and Filter can change the name or cancel the run.
' If the run is not cancelled, the base Go runs first and then the subclass's ExportToFile or
' ExportToStream.
Imports System.IO
Imports System.Windows.Forms
Imports IPublishingProvider=Renvetro.Publish.IPublishProvider
Public MustInherit Class C1ExportProviderBase
    Inherits C1PublishProvider
    Implements Renvetro.Publish.IExportProvider

    Public DefaultExt As String
    Public FileName As String
    Public Filter As String

    Sub New()
        MyBase.New()
    End Sub

    Public MustOverride Sub ExportToFile(ByVal fileName As String)
    Public MustOverride Sub ExportToStream(ByVal st As System.IO.Stream)

    Public Overrides Sub Go(ByVal args() As Object)
        Dim hasFilename As Boolean = False
        Dim hasStream As Boolean = False
        Dim st As Stream = Nothing
        ' Only index 1 is inspected; index 0 passes through untouched to the base Go.
        If Not args Is Nothing AndAlso args.Length > 1 Then
            If TypeOf args(1) Is String Then
                FileName = DirectCast(args(1), String)
                hasFilename = True
            ElseIf TypeOf args(1) Is Stream Then
                st = DirectCast(args(1), Stream)
                hasStream = True
            End If
        End If

        Dim cancel As Boolean = False
        ' The dialog is offered only for file targets, so a stream target never prompts even when
        ' UseDialog is on.
        If UseDialog And hasFilename Then
            If (Me.ShowSaveFileDialog = Windows.Forms.DialogResult.OK) Then cancel = False Else cancel = True

        Else
            cancel = False
        End If

        If Not cancel Then
            MyBase.Go(args)

            If hasFilename Then
                Me.ExportToFile(FileName)
            ElseIf hasStream Then
                Me.ExportToStream(st)
            End If

        End If
    End Sub

    Function ShowSaveFileDialog() As DialogResult
        Dim saveFileDialog As New SaveFileDialog
        With saveFileDialog
            .DefaultExt = DefaultExt
            .FileName = FileName
            .Filter = Filter
        End With
        ShowSaveFileDialog = saveFileDialog.ShowDialog
        ' On OK the chosen path overwrites FileName, which Go then passes to ExportToFile; on any
        ' other result FileName keeps the name that was passed in.
        If ShowSaveFileDialog = Windows.Forms.DialogResult.OK Then
            FileName = saveFileDialog.FileName
        End If
    End Function

    'implement IExportProvider
    Public Sub Export(ByVal fileName As String) Implements Renvetro.Publish.IExportProvider.Export
        ' args(1) declares two slots, so the name lands at index 1 where Go looks for it, and
        ' index 0 stays Nothing.
        Dim args(1) As Object
        args(1) = fileName
        Me.Go(args)
    End Sub

End Class
