' A dialog that lists a document's archives by date and reopens one of them. Init fills the list
' from the archive keys. Each item shows its key parsed as a date, while the item's Name keeps the
' raw key for lookup. Restoring saves the chosen archive to a temporary file and starts another
' instance of the running program on that file.
Imports Renvetro.Document
Imports System.Drawing

Public Class OpenArchiveWindow

    Public Archive As IArchive

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Overloads Sub Init(ByVal Archive As IArchive)
        Me.Archive = Archive
        ListView1.Items.Clear()
        For Each key As String In Archive.GetArchiveKeys
            ' DateTime.Parse throws on a key that is not a date. Image index 0 is the single icon
            ' that the FileIcon setter puts in the ImageList.
            Dim item As ListViewItem = ListView1.Items.Add(DateTime.Parse(key).ToString, 0)
            item.Name = key
            item = Nothing
        Next
        ListView1.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
        ' Selecting the first item raises ItemSelectionChanged, which enables the restore button.
        If ListView1.Items.Count > 0 Then ListView1.Items(0).Selected = True
    End Sub

    Private _FileIcon As Icon

    Public Property FileIcon() As System.Drawing.Icon
        Get
            Return _FileIcon
        End Get
        Set(ByVal value As System.Drawing.Icon)
            _FileIcon = value
            ImageList.Images.Clear()
            ImageList.Images.Add(value)
        End Set
    End Property

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

    Private Sub ButtonRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRestore.Click, ListView1.ItemActivate
        If ListView1.SelectedItems.Count > 0 Then
            ' A fresh GUID name stops each restore from overwriting an earlier temporary file. The
            ' quotes keep a path with spaces together as one argument.
            Dim tmpPath As String = System.IO.Path.Combine(System.IO.Path.GetTempPath, Guid.NewGuid.ToString & ".temp")
            Archive.GetArchive(ListView1.SelectedItems(0).Name).Save(tmpPath)
            System.Diagnostics.Process.Start(Reflection.Assembly.GetEntryAssembly.Location, """" & tmpPath & """")
        End If
    End Sub

    Private Sub ListView1_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ListView1.ItemSelectionChanged
        ButtonRestore.Enabled = (ListView1.SelectedItems.Count > 0)
    End Sub

    Private Sub RestoreWindow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = System.Drawing.SystemFonts.IconTitleFont
    End Sub
End Class
