''' <summary>
''' Lists the files of the folder given in RestorePath, with their last-write times and a shared
''' icon, so the user can pick one to restore. The Restore button raises the Restore event with the
''' full path of the selected file. A handler can set Cancel to keep the window open; otherwise the
''' window closes with DialogResult OK. Every list item uses image index 0, which is the icon put in
''' place by FileIcon.
''' </summary>
Public Class RestoreWindow

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Event Restore(ByVal sender As Object, ByVal e As RestoreEventArgs)

    Dim _FileIcon As Icon
    Public Property FileIcon() As Icon
        Get
            Return _FileIcon
        End Get
        Set(ByVal value As Icon)
            _FileIcon = value
            ' Clearing before adding keeps the icon at index 0, the index every list item refers
            ' to.
            ImageList.Images.Clear()
            ImageList.Images.Add(value)
        End Set
    End Property

    Dim _RestorePath As String
    Public Property RestorePath() As String
        Get
            Return _RestorePath
        End Get
        Set(ByVal value As String)
            Dim FileItem As ListViewItem
            Dim file As String

            _RestorePath = value
            ListView1.Items.Clear()

            ' A missing folder leaves the list empty, and the else branch below then disables
            ' Restore. GetFiles lists only the folder's top level, not subfolders.
            If My.Computer.FileSystem.DirectoryExists(_RestorePath) Then
                For Each file In My.Computer.FileSystem.GetFiles(_RestorePath)
                    FileItem = New ListViewItem()
                    FileItem.Text = My.Computer.FileSystem.GetName(file)
                    FileItem.ImageIndex = 0
                    FileItem.SubItems.Add(My.Computer.FileSystem.GetFileInfo(file).LastWriteTime.ToString)
                    ListView1.Items.Add(FileItem)
                Next
            End If

            ' Selecting the first item raises ItemSelectionChanged, and that handler is what
            ' enables the Restore button. The button is disabled directly only when no files were
            ' found.
            If ListView1.Items.Count > 0 Then
                ListView1.Items(0).Selected = True
            Else
                ButtonRestore.Enabled = False
            End If


        End Set
    End Property


    ''' <summary>
    ''' Carries the file selected for restore.  
    ''' </summary>
    ''' <remarks></remarks>
    Public Class RestoreEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public Filename As String

        Public Sub New(ByVal Filename As String)
            Me.Filename = Filename
        End Sub
    End Class

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

    Private Sub ButtonRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRestore.Click
        ' Reading SelectedItems(0) relies on a selection existing, which the button's enabled
        ' state tracks. The path is rebuilt from the folder and the displayed file name.
        Dim args As New RestoreEventArgs(IO.Path.Combine(_RestorePath, ListView1.SelectedItems(0).Text))
        RaiseEvent Restore(Me, args)
        If Not args.Cancel Then
            DialogResult = System.Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub ListView1_ItemSelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ListView1.ItemSelectionChanged
        ' When an item is deselected, e.IsSelected is False, but the button stays enabled if any
        ' other item is still selected.
        ButtonRestore.Enabled = e.IsSelected OrElse (ListView1.SelectedItems.Count > 0)
    End Sub

    Private Sub RestoreWindow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Font = SystemFonts.IconTitleFont
    End Sub
End Class
