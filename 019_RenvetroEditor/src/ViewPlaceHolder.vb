' Shows XML as a page inside an editor view: Display writes the XML to a temporary .xml file and
' points the embedded WebBrowser at it. When the browser reports that the document has loaded,
' clearing TempXMLFile deletes that file, so the next Display gets a fresh file name. The
' IEditorView members hold no state of their own: IsDirty is always False, and Save,
' NavigationHandler and OnPropertyChanged only raise the matching events so that the host can act
' on them.
Imports Renvetro.Views


''' <summary>
''' Este es un viewer remoto donde se puede ver una página publicada en un servidor web.
''' </summary>
Public Class ViewPlaceHolder : Inherits UserControl : Implements IEditorView


    Public Event Navigate As NavigateDelegate Implements IEditorView.Navigate

    Public Event SelectionChange As IEditorView.SelectionChangeEventHandler Implements IEditorView.SelectionChange
    Public Event NotifySave As IEditorView.NotifySaveEventHandler Implements IEditorView.NotifySave
    Public Event NotifyRefresh As IEditorView.NotifyRefreshEventHandler Implements IEditorView.NotifyRefresh

    Public Event PropertyChanged As IEditorView.PropertyChangedEventHandler Implements IEditorView.PropertyChanged

    Private _tempXMLFile As String
    Private _commands As CommandCollection


    Public Sub New()

        ' Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        _commands = New CommandCollection

    End Sub
    Private Sub Update() Implements IObserver.Update

    End Sub


    Private Sub ViewPlaceHolder_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed


    End Sub

    Private Sub PlaceHolder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Public Property TempXMLFile() As String
        Get
            ' With no name yet, GetTempFileName creates an empty file, its name plus ".xml" is
            ' kept, and the created file is deleted; for example "tmp5A.tmp" becomes
            ' "tmp5A.tmp.xml", and that file only exists once Display writes it.
            If _tempXMLFile Is Nothing Or _tempXMLFile = "" Then
                Dim tempFile As String
                tempFile = My.Computer.FileSystem.GetTempFileName()
                _tempXMLFile = tempFile & ".xml"
                My.Computer.FileSystem.DeleteFile(tempFile)
            End If
            Return _tempXMLFile
        End Get
        Set(ByVal value As String)
            ' Clearing the property deletes the current file. A failed delete, for example when
            ' the file is already gone, is ignored, and the next Get builds a new name.
            If (value Is Nothing Or value = "") And Not _tempXMLFile Is Nothing Then
                Try
                    My.Computer.FileSystem.DeleteFile(_tempXMLFile)
                Catch
                End Try
            End If
            _tempXMLFile = value
        End Set
    End Property

    ''' <summary>
    ''' Shows the given XML: it is written to TempXMLFile and the browser opens that file.
    ''' </summary>
    Public Sub Display(ByVal xml As String)
        ' The first TempXMLFile read stores the name, so the write and the Navigate call use the
        ' same path. The file is overwritten, not appended to.
        My.Computer.FileSystem.WriteAllText(TempXMLFile, xml, False)
        WebBrowser1.Navigate(TempXMLFile)
    End Sub

    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        'Borro el archivo temporal
        TempXMLFile = Nothing
    End Sub
#Region "IEditorView"
    Public Property Commands() As CommandCollection Implements IEditorView.Commands
        Get
            Return _commands
        End Get
        Set(ByVal value As CommandCollection)
            _commands = value
        End Set
    End Property

#Region "IEditor"

    Property IsDirty() As Boolean Implements IEditorView.IsDirty
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    Sub NavigationHandler(ByVal Sender As Object, ByVal EventArgs As NavigationEventArgs) Implements IEditorView.NavigationHandler
        ' The view does not act on the navigation itself; it passes the arguments to whoever
        ' handles Navigate.
        RaiseEvent Navigate(Sender, EventArgs)
    End Sub

    Sub Save() Implements IEditorView.Save
        ' Saving is left to the NotifySave subscribers; the view has nothing to write.
        RaiseEvent NotifySave(Me, New EventArgs)
    End Sub

    Public Event IsDirtyChanged As IEditorView.IsDirtyChangedEventHandler Implements IEditorView.IsDirtyChanged

    Sub OnNavigate(sender As Object, e As NavigationEventArgs) Implements IEditorView.OnNavigate
    End Sub
    Sub OnPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements IEditorView.OnPropertyChanged
        'Forward to parent
        RaiseEvent PropertyChanged(sender, e)
    End Sub

#Region "IEditorFactory"
    Public Event AfterEditorInitialized As IEditorView.AfterEditorInitializedEventHandler Implements IEditorView.AfterEditorInitialized
#End Region
#End Region
#End Region
End Class
