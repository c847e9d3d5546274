Imports System.IO
Imports System.Web.Services.Protocols
Imports Renvetro.SampleModel

''' <summary>
''' Lists the samples with a search box, shows the chosen one's description (or DefaultPage), and
''' hands a sample's file on through Open or Import. A sample's files are looked for in
''' SamplesFolder and, when missing there, downloaded from the samples service.
''' </summary>
Public Class SamplesView
    Inherits UserControl

    ''' <summary>
    ''' Close and Help only pass on their buttons' clicks; the host decides what closing or help
    ''' means.
    ''' </summary>
    Public Event Close(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Help(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Import(ByVal sender As Object, ByVal e As SampleEventArgs)
    Public Event Open(ByVal sender As Object, ByVal e As SampleEventArgs)

    ''' <summary>
    ''' SerialNumber, ProductCode and EditionIds are sent as they stand to the samples service by
    ''' LoadSamples and GetSampleFile; nothing here checks them.
    ''' </summary>
    Public SerialNumber As String
    Public ProductCode As String
    ''' <summary>
    ''' View fetches only ViewFormatExtension. OpenFormatExtensions lists, in order of preference,
    ''' the formats Open and Import accept, and it also decides which rows count as local. When it
    ''' is empty, no sample is local and Open ends with the "not available" message.
    ''' </summary>
    Public ViewFormatExtension As String = "pdf"
    Public OpenFormatExtensions() As String = New String() {}
    ''' <summary>
    ''' Downloaded files are saved here too, so a sample fetched once is found locally the next
    ''' time.
    ''' </summary>
    Public SamplesFolder As String = Path.Combine(My.Application.Info.DirectoryPath, "Samples")

    ''' <summary>
    ''' Never Nothing, because the EditionIds setter turns Nothing into an empty array; String.Join
    ''' and the Length check in GetSampleFile rely on this.
    ''' </summary>
    Private _EditionIds() As String = New String() {}
    Private _Samples As Samples
    Private _DefaultPage As DefaultPage
    ''' <summary>
    ''' A key asked for by SelectSample before any row had it; the Samples setter tries it again.
    ''' Only the latest such key is kept.
    ''' </summary>
    Private PendingKey As String

    Private WithEvents SearchText As New TextBox
    Private WithEvents SearchButton As New Button
    Private WithEvents SampleList As New ListView
    Private DetailPanel As New Panel
    Private DetailLabel As New Label
    Private WithEvents ViewButton As New Button
    Private WithEvents OpenButton As New Button
    Private WithEvents ImportButton As New Button
    Private WithEvents HelpButton As New Button
    Private WithEvents CloseButton As New Button

    Public Sub New()
        ' FixedPanel.Panel1 keeps the list at its 290-pixel width when the control is resized, so
        ' any extra width goes to the detail side.
        Dim Split As New SplitContainer With {.Size = New Size(784, 530), .FixedPanel = FixedPanel.Panel1, .SplitterDistance = 290, .Dock = DockStyle.Fill}
        Dim SearchBar As New Panel With {.Dock = DockStyle.Top, .Height = 30}
        ' With RightToLeft flow, the first control added (Close) sits at the right edge, so the
        ' buttons read View, Open, Import, Help, Close from left to right.
        Dim Buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}

        SearchText.SetBounds(6, 4, 200, 20)
        SearchButton.Text = "Search"
        SearchButton.SetBounds(212, 3, 70, 23)
        SearchBar.Controls.AddRange(New Control() {SearchText, SearchButton})

        SampleList.Dock = DockStyle.Fill
        SampleList.View = View.Details
        SampleList.FullRowSelect = True
        SampleList.MultiSelect = False
        SampleList.HideSelection = False
        SampleList.Columns.Add("", 22)
        SampleList.Columns.Add("Title", 170)
        SampleList.Columns.Add("Category", 90)
        ' Image 0 marks a local sample, 1 one still to download (see SampleItem); blank placeholders.
        SampleList.SmallImageList = New ImageList
        SampleList.SmallImageList.Images.Add(New Bitmap(16, 16))
        SampleList.SmallImageList.Images.Add(New Bitmap(16, 16))
        Split.Panel1.Controls.Add(SampleList)
        Split.Panel1.Controls.Add(SearchBar)

        DetailPanel.Dock = DockStyle.Fill
        DetailLabel.Dock = DockStyle.Fill
        DetailLabel.Padding = New Padding(12)
        DetailLabel.BackColor = Color.White
        ' Starts hidden; ShowSelected switches between this label and DefaultPage.
        DetailLabel.Visible = False
        DetailPanel.Controls.Add(DetailLabel)
        Split.Panel2.Controls.Add(DetailPanel)

        CloseButton.Text = "Close"
        HelpButton.Text = "Help"
        ImportButton.Text = "Import"
        ' Stays hidden until AllowImport is set to True.
        ImportButton.Visible = False
        OpenButton.Text = "Open"
        ViewButton.Text = "View"
        Buttons.Controls.AddRange(New Control() {CloseButton, HelpButton, ImportButton, OpenButton, ViewButton})

        Controls.Add(Split)
        Controls.Add(Buttons)
        ' Nothing is selected yet, so this disables View, Open and Import.
        ShowSelected()
    End Sub

    Private _AllowImport As Boolean

    Public Property AllowImport() As Boolean
        Get
            Return _AllowImport
        End Get
        Set(ByVal value As Boolean)
            _AllowImport = value
            ' This sets visibility only; Enabled still follows the selection through ShowSelected.
            ImportButton.Visible = value
        End Set
    End Property

    Public Property DefaultPage() As DefaultPage
        Get
            Return _DefaultPage
        End Get
        Set(ByVal value As DefaultPage)
            ' The old page is taken out before the new one is added, so DetailPanel holds at most
            ' one default page; setting Nothing just removes it. ShowSelected then hides the new
            ' page if a sample is already chosen.
            If _DefaultPage IsNot Nothing Then DetailPanel.Controls.Remove(_DefaultPage)
            _DefaultPage = value
            If value IsNot Nothing Then DetailPanel.Controls.Add(value)
            ShowSelected()
        End Set
    End Property

    Public Property EditionIds() As String()
        Get
            Return _EditionIds
        End Get
        Set(ByVal value As String())
            ' Nothing becomes an empty array.
            _EditionIds = If(value, New String() {})
        End Set
    End Property

    Public Property Samples() As Samples
        Get
            Return _Samples
        End Get
        Set(ByVal value As Samples)
            _Samples = value
            ' Nothing empties the list instead of leaving the old rows. Rebuilding clears the
            ' selection, so a key kept earlier is selected again afterwards.
            If value Is Nothing Then ShowSamples(New List(Of Sample)) Else ShowSamples(value.Items)
            If PendingKey IsNot Nothing Then SelectSample(PendingKey)
        End Set
    End Property

    ''' <summary>
    ''' The catalogue from the samples service, or Nothing when the service can't be reached.
    ''' </summary>
    Public Function LoadSamples() As Samples
        ' Any failure (network, a service fault, or XML that does not fit Samples) gives Nothing,
        ' so the caller cannot tell which one happened.
        Try
            Using Service As New Server_Samples.Services
                ' The edition ids go as one comma-joined string, e.g. {"A","B"} becomes "A,B"; an
                ' empty array gives an empty string.
                Dim Xml As Xml.XmlElement = Service.GetSamplesXml(ProductCode, String.Join(",", EditionIds), SerialNumber)
                Dim Serializer As New Xml.Serialization.XmlSerializer(GetType(Samples))
                Return DirectCast(Serializer.Deserialize(New Xml.XmlNodeReader(Xml)), Samples)
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Selects the sample of that name; before the samples are set, once they are.
    ''' </summary>
    Public Sub SelectSample(ByVal Key As String)
        ' The indexer looks for a row whose Name equals Key and gives Nothing when there is none.
        Dim Item As ListViewItem = SampleList.Items(Key)
        If Item Is Nothing Then
            PendingKey = Key
        Else
            PendingKey = Nothing
            ' Selecting raises SelectedIndexChanged, which runs ShowSelected and so updates the
            ' details and buttons.
            Item.Selected = True
            Item.EnsureVisible()
        End If
    End Sub

    Private Sub ShowSamples(ByVal List As IEnumerable(Of Sample))
        SampleList.BeginUpdate()
        ' Clearing drops the selection, so after a search or a new catalogue nothing is selected
        ' and the default page shows.
        SampleList.Items.Clear()
        For Each Sample As Sample In List
            Dim Item As New SampleItem(Sample)
            ' Only the open formats count, not the view format. With {"bpdx"}, Bakery is local
            ' when Samples\Bakery.bpdx exists, even if Bakery.pdf does not.
            Item.IsLocal = Array.Exists(OpenFormatExtensions, Function(Ext) File.Exists(Path.Combine(SamplesFolder, Sample.GetFilename(Ext))))
            SampleList.Items.Add(Item)
        Next
        SampleList.EndUpdate()
        ShowSelected()
    End Sub

    Private Function SelectedSample() As Sample
        If SampleList.SelectedItems.Count = 0 Then Return Nothing
        ' MultiSelect is off, so there is at most one selected row; the cast holds because
        ' ShowSamples adds only SampleItem rows.
        Return DirectCast(SampleList.SelectedItems(0), SampleItem).Sample
    End Function

    Private Sub ShowSelected()
        Dim Sample As Sample = SelectedSample()
        If Sample IsNot Nothing Then DetailLabel.Text = Sample.Title & vbCrLf & Sample.Category & vbCrLf & vbCrLf & Sample.Description
        DetailLabel.Visible = Sample IsNot Nothing
        If _DefaultPage IsNot Nothing Then _DefaultPage.Visible = Sample Is Nothing
        ViewButton.Enabled = Sample IsNot Nothing
        OpenButton.Enabled = Sample IsNot Nothing
        ImportButton.Enabled = Sample IsNot Nothing
    End Sub

    ''' <summary>
    ''' A hit counts how often the term stands in the title, category and description.
    ''' </summary>
    Private Shared Function CountTerm(ByVal Term As String, ByVal Sample As Sample) As Integer
        ' Both sides are lowercased, so matching ignores case; a Nothing description joins as an
        ' empty string.
        Dim Text As String = (Sample.Title & " " & Sample.Category & " " & Sample.Description).ToLower
        Dim Count As Integer = 0
        Dim Index As Integer = Text.IndexOf(Term.ToLower)
        While Index >= 0
            Count += 1
            ' The next search starts at Index + 1, so overlapping hits count: "aa" in "aaa" counts
            ' 2.
            Index = Text.IndexOf(Term.ToLower, Index + 1)
        End While
        Return Count
    End Function

    Private Sub Search()
        If _Samples Is Nothing Then Return
        ' A blank or all-space search shows the whole catalogue again.
        If SearchText.Text.Trim.Length = 0 Then
            ShowSamples(_Samples.Items)
        Else
            ' SimpleSearcher's results, with CountTerm passed to it for scoring, replace the rows
            ' shown.
            ShowSamples(New SimpleSearcher(Of Sample)().FindResults(SearchText.Text, _Samples.Items, AddressOf CountTerm))
        End If
    End Sub

    ''' <summary>
    ''' The sample's file in the first of the formats that it has, local or downloaded into
    ''' SamplesFolder; Nothing (after telling the user) when it has none or can't be fetched.
    ''' </summary>
    Private Function GetSampleFile(ByVal Sample As Sample, ByVal Extensions() As String) As String
        ' Every format is looked for locally before the service is asked, so a local copy of a
        ' later format wins over downloading an earlier one.
        For Each Ext As String In Extensions
            Dim Local As String = Path.Combine(SamplesFolder, Sample.GetFilename(Ext))
            If File.Exists(Local) Then Return Local
        Next
        Dim EditionId As String = Sample.EditionId
        ' A sample with no EditionId falls back to the first of EditionIds; if that list is empty,
        ' the id is sent unchanged.
        If String.IsNullOrEmpty(EditionId) AndAlso EditionIds.Length > 0 Then EditionId = EditionIds(0)
        Try
            Using Service As New Server_Samples.Services
                For Each Ext As String In Extensions
                    Dim Url As String
                    Try
                        ' Only a SoapException from this call skips to the next format; any other
                        ' error goes to the outer Catch and ends the search with the download
                        ' message.
                        Url = Service.GetDownloadUrl(EditionId, Sample.GetFilename(Ext), SerialNumber)
                    Catch ex As SoapException
                        ' This format is not offered; try the next.
                        Continue For
                    End Try
                    Dim Local As String = Path.Combine(SamplesFolder, Sample.GetFilename(Ext))
                    ' DownloadFile does not create folders, so the folder is made first;
                    ' CreateDirectory does nothing when it already exists.
                    Directory.CreateDirectory(SamplesFolder)
                    Using Client As New Net.WebClient
                        Client.DownloadFile(Url, Local)
                    End Using
                    ' The first format the service offers is the one downloaded; the remaining
                    ' formats are not tried.
                    Return Local
                Next
            End Using
        Catch ex As Exception
            MessageBox.Show("The sample could not be downloaded. Please make sure you have a working internet connection and try again." & _
                vbCrLf & vbCrLf & "Details: " & ex.Message, "Sample Plan Browser", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return Nothing
        End Try
        ' This is reached when the service refused every format, or when Extensions was empty.
        MessageBox.Show("The sample """ & Sample.Title & """ is not available.", "Sample Plan Browser", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Return Nothing
    End Function

    Private Sub SampleList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SampleList.SelectedIndexChanged
        ShowSelected()
    End Sub

    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SearchButton.Click
        Search()
    End Sub

    Private Sub SearchText_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles SearchText.KeyDown
        If e.KeyCode = Keys.Enter Then Search()
    End Sub

    Private Sub ViewButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewButton.Click
        Dim Sample As Sample = SelectedSample()
        If Sample Is Nothing Then Return
        Dim Filename As String = GetSampleFile(Sample, New String() {ViewFormatExtension})
        ' Process.Start opens the file with the program registered for its extension.
        If Filename IsNot Nothing Then Process.Start(Filename)
    End Sub

    ''' <summary>
    ''' ItemActivate (a double-click or Enter on a row) does the same as the Open button.
    ''' </summary>
    Private Sub OpenButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OpenButton.Click, SampleList.ItemActivate
        Dim Sample As Sample = SelectedSample()
        If Sample Is Nothing Then Return
        Dim Filename As String = GetSampleFile(Sample, OpenFormatExtensions)
        ' The handler gets a local path, whether the file was found or has just been downloaded;
        ' Import below differs only in the event it raises.
        If Filename IsNot Nothing Then RaiseEvent Open(Me, New SampleEventArgs(Sample, Filename))
    End Sub

    Private Sub ImportButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImportButton.Click
        Dim Sample As Sample = SelectedSample()
        If Sample Is Nothing Then Return
        Dim Filename As String = GetSampleFile(Sample, OpenFormatExtensions)
        If Filename IsNot Nothing Then RaiseEvent Import(Me, New SampleEventArgs(Sample, Filename))
    End Sub

    Private Sub HelpButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpButton.Click
        ' The button's own EventArgs are passed on unchanged.
        RaiseEvent Help(Me, e)
    End Sub

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CloseButton.Click
        RaiseEvent Close(Me, e)
    End Sub
End Class
