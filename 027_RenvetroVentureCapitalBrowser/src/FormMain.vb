' Main window of a venture capital funder browser. LoadDatabase reads an XML stream into a
' Companies collection, LoadCompanies fills the filter combo boxes from it, and ShowCompanies
' lists the funders in ListView1. Changing any filter combo runs RefreshCompanies, which narrows
' the full collection through the location, industry, stage and funding-need filters in turn and
' shows the result. Selecting a row maps it back to its Company through Lookup and fills the
' detail panel. IgnoreSearch blocks refreshes while combos are set in code, Loaded keeps layout
' changes out of My.Settings until a database is loaded, and FormClosed and FormMain_Load save and
' restore the window layout.
Imports System.IO
Imports System.Xml

Public Class FormMain

  ''' <summary>
  ''' Full, unfiltered collection; RefreshCompanies always starts filtering from this, never from
  ''' the last result.
  ''' </summary>
  Dim Companies As Companies
  ''' <summary>
  ''' Keyed by the ListViewItem instance, and rebuilt by each ShowCompanies call, so it only holds
  ''' rows currently in the list.
  ''' </summary>
  Dim Lookup As Dictionary(Of ListViewItem, Company)
  ''' <summary>
  ''' While True, the four SelectedIndexChanged handlers return without refreshing the list.
  ''' </summary>
  Dim IgnoreSearch As Boolean = False
  ''' <summary>
  ''' Kept for the life of the form, so the chosen sort column and direction survive every refresh.
  ''' </summary>
  Dim lvwColumnSorter As New ListViewColumnSorter()
  ''' <summary>
  ''' Set only at the end of LoadDatabase; the layout handlers ignore events until then.
  ''' </summary>
  Dim Loaded As Boolean = False
  ''' <summary>
  ''' Replaced by the database's currency; used in the funding-needs items and the investment range
  ''' text.
  ''' </summary>
  Dim Currency As String = "$"
  Property AllowState As Boolean
    Set(value As Boolean)
      _AllowState = value
      If Not _AllowState Then
        ' Index 2 is the column that shows Company.state; ShowCompanies still adds the state
        ' subitem, but with no column it is not displayed.
        ListView1.Columns.RemoveAt(2)
      End If
    End Set
    Get
      Return _AllowState
    End Get
  End Property
  Dim _AllowState As Boolean

  Private Sub LoadCompanies(Companies As Companies)
    Me.Companies = Companies
    Me.AllowState = Companies.AllowState
    Currency = Companies.Currency

    ' Fix-up search currency?
    Dim NewItems As New List(Of String)
    For Each Item As String In ComboBoxFundingNeeds.Items
      ' Each "$" in the existing item text is swapped for the database currency symbol.
      NewItems.Add(Item.Replace("$", Currency))
    Next
    ComboBoxFundingNeeds.Items.Clear()
    ComboBoxFundingNeeds.Items.AddRange(NewItems.ToArray)

    ' Load locations
    ComboBoxLocation.Items.Clear()
    For Each Location As String In Companies.GetAllLocations
      ComboBoxLocation.Items.Add(Location)
    Next
    ' Switching Sorted on sorts the items already added, and switching it off again keeps the "-
    ' All -" entry inserted next at index 0 instead of sorting it in.
    ComboBoxLocation.Sorted = True
    ComboBoxLocation.Sorted = False
    ' Index 0 is the entry every GetAllCompanies_ filter treats as no filter.
    ComboBoxLocation.Items.Insert(0, "- All -")

    ' Load stages
    ComboBoxFundingStage.Items.Clear()
    For Each Stage As String In Companies.GetAllStages
      ComboBoxFundingStage.Items.Add(Stage)
    Next
    ComboBoxFundingStage.Sorted = True
    ComboBoxFundingStage.Sorted = False
    ComboBoxFundingStage.Items.Insert(0, "- All -")

    ' Load business industry
    ComboBoxBusinessIndustry.Items.Clear()
    For Each Industry As Industry In Companies.GetAllIndustries
      ' Industry objects are added as they are, so GetAllCompanies_Industry can cast SelectedItem
      ' back to Industry; the combo shows their ToString text.
      ComboBoxBusinessIndustry.Items.Add(Industry)
    Next
    ComboBoxBusinessIndustry.Sorted = True
    ComboBoxBusinessIndustry.Sorted = False
    ComboBoxBusinessIndustry.Items.Insert(0, "- All -")

    ' Load company list
    IgnoreSearch = True
    ' Each SelectedIndex change raises SelectedIndexChanged; with IgnoreSearch set, the four
    ' resets cause no refresh, and one ShowCompanies of the full set follows.
    ComboBoxBusinessIndustry.SelectedIndex = 0
    ComboBoxFundingNeeds.SelectedIndex = 0
    ComboBoxFundingStage.SelectedIndex = 0
    ComboBoxLocation.SelectedIndex = 0
    IgnoreSearch = False
    ShowCompanies(Companies)
  End Sub

  ''' <summary>
  ''' Occurs when the user clicks a column header.
  ''' </summary>
  ''' <param name="sender">Sender object</param>
  ''' <param name="e">Arguments</param>
  Private Sub ListView1_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles ListView1.ColumnClick

    ' Determine whether the column is the same as the last column clicked.
    If e.Column = lvwColumnSorter.SortColumn Then
      ' Reverse the current sort direction for this column.
      If lvwColumnSorter.Order = SortOrder.Ascending Then
        lvwColumnSorter.Order = SortOrder.Descending
      Else
        lvwColumnSorter.Order = SortOrder.Ascending
      End If
    Else
      ' Set the column number that is to be sorted; default to ascending.
      lvwColumnSorter.SortColumn = e.Column
      ' A newly clicked column always starts ascending; only a second click on the same column
      ' flips direction.
      lvwColumnSorter.Order = SortOrder.Ascending
    End If

    ' Perform the sort with these new sort options.
    ListView1.Sort()

    ' Keep the selected item visible after sorting
    If ListView1.SelectedIndices.Count > 0 Then
      ' Sort moves rows, so the first selected row is scrolled back into view.
      ListView1.EnsureVisible(ListView1.SelectedIndices(0))
    End If
  End Sub

  ' Show a list of companies
  Private Sub ShowCompanies(Companies As Companies)

    ' Remember the current selection so we can restore it
    ' after refresh
    Lookup = New Dictionary(Of ListViewItem, Company)
    ' Rows are recreated below, so the selection is kept by item Name (the company ID) rather than
    ' by item instance.
    RememberSelection()

    ' Load the companies
    ListView1.Items.Clear()
    ' The sorter is detached while rows are added so the list is not sorted on each insert.
    ListView1.ListViewItemSorter = Nothing
    For Each Company As Company In Companies
      Dim Item As ListViewItem = ListView1.Items.Add(
        Company.companyname)
      ' This key is what RememberSelection reads and RestoreSelection looks up with ContainsKey.
      Item.Name = Company.ID.ToString
      With Item
        .SubItems.Add(Company.city)
        .SubItems.Add(Company.state)
      End With
      Lookup.Add(Item, Company)
    Next
    ' Order by company name
    ListView1.ListViewItemSorter = lvwColumnSorter
    ' Reattaching the sorter and sorting applies the current column and direction, which start on
    ' column 0 (company name) until a header is clicked.
    ListView1.Sort()

    ' Restore the selection
    RestoreSelection()

    ' Show information in the status bar
    If Companies.Count = 1 Then
      ' Exactly one result gives "1 funder found"; zero or more than one use the plural.
      ToolStripStatusLabel1.Text = Companies.Count.ToString() & " funder found"
    Else
      ToolStripStatusLabel1.Text = Companies.Count.ToString() & " funders found"
    End If

  End Sub

  ''' <summary>
  ''' ID string of the row selected before the last refresh, or Nothing.
  ''' </summary>
  Dim SelectedKey As String
  ' Remember the current selection
  Private Sub RememberSelection()
    If ListView1.SelectedItems.Count > 0 Then
      SelectedKey = ListView1.SelectedItems(0).Name
    Else
      SelectedKey = Nothing
    End If
  End Sub


  ' Restore any previously selected node, or the first node
  Private Sub RestoreSelection()
    ' If the remembered company survived the new filters it is reselected; otherwise the first row
    ' is; with no rows the detail panel shows the no-results message. Setting Selected raises
    ' ItemSelectionChanged, which fills the detail panel.
    If (Not SelectedKey Is Nothing) AndAlso ListView1.Items.ContainsKey(SelectedKey) Then
      ' Restore a selected company
      ListView1.Items(SelectedKey).Selected = True
      ListView1.EnsureVisible(ListView1.Items(SelectedKey).Index)
    ElseIf ListView1.Items.Count > 0 Then
      ' Select first node
      ListView1.Items(0).Selected = True
    Else
      ' Clear
      ShowVcDatabase(Nothing)
    End If
  End Sub

#Region "Form"

  ''' <summary>
  ''' RanOnce tells the next FormMain_Load to restore the saved layout. Location and Size are only
  ''' saved in the Normal state, so the maximised flag is stored separately.
  ''' </summary>
  Private Sub FormMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

    ' Flag that the form has been loaded at least once
    My.Settings.RanOnce = True

    ' Flag if maximised
    My.Settings.Maximized = (Me.WindowState = FormWindowState.Maximized)

    ' Save settings
    My.Settings.Save()

  End Sub

  Private Sub FormMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    ' Set default font
    Me.Font = System.Drawing.SystemFonts.IconTitleFont

    If My.Settings.RanOnce Then
      ' Restore previous position
      Me.WindowState = FormWindowState.Normal
      Me.Location = My.Settings.Location
      Me.Size = My.Settings.Size
      If My.Settings.Maximized Then Me.WindowState = FormWindowState.Maximized
      SplitContainer1.SplitterDistance = My.Settings.SplitterDistance
      ListView1.Columns(0).Width = My.Settings.ColumnWidth0
      ListView1.Columns(1).Width = My.Settings.ColumnWidth1
      ' The third column can be absent once AllowState has been set to False.
      If ListView1.Columns.Count > 2 Then
        ListView1.Columns(2).Width = My.Settings.ColumnWidth2
      End If

    Else
      ' First run: Windows picks the bounds, and the current layout is stored as the defaults.
      Me.StartPosition = FormStartPosition.WindowsDefaultBounds
      ' Save defaults
      My.Settings.SplitterDistance = SplitContainer1.SplitterDistance
      My.Settings.Size = Me.Size
      My.Settings.Location = Me.Location
      ' These string keys match the ones built in ListView1_ColumnWidthChanged.
      My.Settings("ColumnWidth0") = ListView1.Columns(0).Width
      My.Settings("ColumnWidth1") = ListView1.Columns(1).Width
      If ListView1.Columns.Count > 2 Then
        My.Settings("ColumnWidth2") = ListView1.Columns(2).Width
      End If

    End If
  End Sub

#End Region

  ''' <summary>
  ''' Load a database, from a stream.
  ''' </summary>
  ''' <param name="DatabaseStream">The database stream.</param>
  Public Sub LoadDatabase(DatabaseStream As Stream)

    ' Load companies
    Dim Reader As XmlReader = XmlReader.Create(DatabaseStream)
    LoadCompanies(Companies.Load(Reader))

    ' Set after loading, so layout events raised while the data loads are not written to settings.
    Loaded = True

  End Sub

#Region "Show Venture Capital database"

  ' Selected item has changed => Show information in FlowLayoutPanel1
  Private Sub ListView1_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles ListView1.ItemSelectionChanged
    ' ItemSelectionChanged fires for deselection too; only the newly selected row updates the
    ' panel.
    If e.IsSelected Then
      ' Every row in the list was added to Lookup in the same ShowCompanies call, so the key is
      ' present.
      ShowVcDatabase(Lookup.Item(e.Item))
    End If
  End Sub

  'Show a selected company from the list of current Companies
  Private Sub ShowVcDatabase(Company As Company)

    ' Nothing is passed only when the list is empty; all text is cleared and the three group boxes
    ' hidden.
    If Company Is Nothing Then

      LabelName.Text = "No Venture Capital funders were found. Please change your search criteria."
      LabelAddress1.Text = String.Empty
      LabelAddress2.Text = String.Empty
      LabelLocation.Text = String.Empty
      LabelPhone.Text = String.Empty
      LabelFax.Text = String.Empty
      LinkEmail.Text = String.Empty
      LinkWeb.Text = String.Empty
      LabelInvestment.Text = String.Empty

      IndustryGroupBox.Visible = False
      StagesGroupBox.Visible = False
      LocationsGroupBox.Visible = False
    Else

      ' Show the results
      LabelName.Text = Company.companyname
      LabelAddress1.Text = Company.streetaddress
      ' Optional lines are hidden when empty, but their text is still set.
      LabelAddress2.Visible = Not String.IsNullOrEmpty(Company.streetaddress2)
      LabelAddress2.Text = Company.streetaddress2
      LabelLocation.Text = Company.city & ", " & Company.state & " " & Company.zip
      LabelPhone.Visible = Not String.IsNullOrEmpty(Company.phone)
      LabelPhone.Text = "Phone: " + Company.phone
      LabelFax.Visible = Not String.IsNullOrEmpty(Company.fax)
      LabelFax.Text = "Fax: " + Company.fax

      LinkEmail.Visible = Not String.IsNullOrEmpty(Company.email)
      LinkEmail.Text = Company.email
      LinkWeb.Visible = Not String.IsNullOrEmpty(Company.webaddress)
      LinkWeb.Text = Company.webaddress
      ' "{0:0,0}" groups thousands, so 250000 shows as "250,000" using the current culture's
      ' separator.
      LabelInvestment.Text = "Investment range: " + Currency + _
        String.Format("{0:0,0}", Company.mininvestment) + " to " + _
        Currency + String.Format("{0:0,0}", Company.maxinvestment)
      IndustryGroupBox.Visible = True
      ' Clear only removes controls from the panel, so the old labels are disposed first.
      DisposeChildren(IndustryPanel)
      IndustryPanel.Controls.Clear()
      For Each Industry As Industry In Company.industry
        Dim BusinessType As New Label
        With BusinessType
          .Margin = New Padding(3)
          .AutoSize = True
          .Text = Industry.ToString
        End With
        IndustryPanel.Controls.Add(BusinessType)
      Next

      StagesGroupBox.Visible = True
      DisposeChildren(StagesPanel)
      StagesPanel.Controls.Clear()
      For Each Stage As String In Company.stage
        Dim StageLabel As New Label
        With StageLabel
          .Margin = New Padding(3)
          .AutoSize = True
          .Text = Stage
        End With
        StagesPanel.Controls.Add(StageLabel)
      Next

      LocationsGroupBox.Visible = True
      DisposeChildren(LocationsPanel)
      LocationsPanel.Controls.Clear()
      For Each Location As String In Company.location
        Dim LocationLabel As New Label
        With LocationLabel
          .Margin = New Padding(3)
          .AutoSize = True
          .Text = Location
        End With
        LocationsPanel.Controls.Add(LocationLabel)
      Next

    End If

  End Sub

  Private Sub DisposeChildren(Panel As Control)
    ' Runs backwards because disposing a child removes it from Panel.Controls, shifting later
    ' indices down.
    For i As Integer = Panel.Controls.Count - 1 To 0 Step -1
      Panel.Controls(i).Dispose()
    Next
  End Sub

  Private Sub LinkEmail_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkEmail.LinkClicked
    Process.Start("mailto:" & LinkEmail.Text)
  End Sub

  Private Sub LinkWeb_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkWeb.LinkClicked
    Dim Address As Uri = Nothing
    If Not Uri.TryCreate(LinkWeb.Text, UriKind.Absolute, Address) Then
      Uri.TryCreate("http://" & LinkWeb.Text, UriKind.Absolute, Address)
    End If
    ' Only http and https addresses are opened; any other scheme, or text that still fails to
    ' parse, does nothing.
    If Address IsNot Nothing AndAlso
      (Address.Scheme = Uri.UriSchemeHttp OrElse Address.Scheme = Uri.UriSchemeHttps) Then
      Process.Start(Address.AbsoluteUri)
    End If
  End Sub

#End Region

#Region "Search"

  Private Sub RefreshCompanies()
    ' Each filter takes the previous filter's output, so all four criteria are combined.
    Dim CompaniesSearch As Companies = Companies
    CompaniesSearch = GetAllCompanies_Location(CompaniesSearch)
    CompaniesSearch = GetAllCompanies_Industry(CompaniesSearch)
    CompaniesSearch = GetAllCompanies_Stage(CompaniesSearch)
    CompaniesSearch = GetAllCompanies_Needs(CompaniesSearch)
    ShowCompanies(CompaniesSearch)
  End Sub

  ' Get all companies for any funding needs
  Private Function GetAllCompanies_Needs(Companies As Companies) As Companies
    ' Index 0 keeps every company; indices 1 to 11 pick a funding range, for example index 3 calls
    ' SearchByNeeds(100000, 200000).
    Select Case ComboBoxFundingNeeds.SelectedIndex
      Case 0
        ' All funding needs
        Return Companies
      Case 1
        Return Companies.SearchByNeeds(0, 50000)
      Case 2
        Return Companies.SearchByNeeds(50000, 100000)
      Case 3
        Return Companies.SearchByNeeds(100000, 200000)
      Case 4
        Return Companies.SearchByNeeds(200000, 300000)
      Case 5
        Return Companies.SearchByNeeds(300000, 400000)
      Case 6
        Return Companies.SearchByNeeds(400000, 500000)
      Case 7
        Return Companies.SearchByNeeds(500000, 1000000)
      Case 8
        Return Companies.SearchByNeeds(1000000, 2000000)
      Case 9
        Return Companies.SearchByNeeds(2000000, 5000000)
      Case 10
        Return Companies.SearchByNeeds(5000000, 10000000)
      Case 11
        Return Companies.SearchByNeeds(10000000, 100000000)
    End Select
  End Function

  ' Get all companies for any stage
  Private Function GetAllCompanies_Stage(Companies As Companies) As Companies
    Dim Index As Integer = ComboBoxFundingStage.SelectedIndex
    If Index = 0 Then Return Companies

    ' Index 0 is "- All -", so any other index holds a stage string taken from GetAllStages.
    Return Companies.SearchByStage(CType(ComboBoxFundingStage.SelectedItem, String))

  End Function

  ' Get all companies for any industry
  Private Function GetAllCompanies_Industry(Companies As Companies) As Companies
    Dim Index As Integer = ComboBoxBusinessIndustry.SelectedIndex
    If Index = 0 Then Return Companies

    ' The cast succeeds because LoadCompanies added Industry objects, not strings.
    Return Companies.SearchByIndustry(CType(ComboBoxBusinessIndustry.SelectedItem, Industry))
  End Function

  ' Get all companies for any location
  Private Function GetAllCompanies_Location(Companies As Companies) As Companies
    Dim Index As Integer = ComboBoxLocation.SelectedIndex
    If Index = 0 Then Return Companies

    Return Companies.SearchByLocation(CType(ComboBoxLocation.SelectedItem, String))

  End Function

  ''' <summary>
  ''' The four combo handlers share one rule: refresh unless LoadCompanies is resetting the filters.
  ''' </summary>
  Private Sub ComboBoxFundingNeeds_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxFundingNeeds.SelectedIndexChanged
    If IgnoreSearch Then Return
    RefreshCompanies()
  End Sub

  Private Sub ComboBoxLocation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxLocation.SelectedIndexChanged
    If IgnoreSearch Then Return
    RefreshCompanies()

  End Sub

  Private Sub ComboBoxBusinessType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxBusinessIndustry.SelectedIndexChanged
    If IgnoreSearch Then Return
    RefreshCompanies()

  End Sub

  Private Sub ComboBoxFundingStage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxFundingStage.SelectedIndexChanged
    If IgnoreSearch Then Return
    RefreshCompanies()

  End Sub
#End Region

#Region "Font"

  Private Sub FlowLayoutPanel1_FontChanged(sender As Object, e As EventArgs) Handles FlowLayoutPanel1.FontChanged
    ' The company name is always the bold variant of the detail panel's font.
    LabelName.Font = New Font(FlowLayoutPanel1.Font, FontStyle.Bold)
  End Sub

  Private Sub FormMain_FontChanged(sender As Object, e As EventArgs) Handles Me.FontChanged
    ' Setting the form font in FormMain_Load raises this, making the detail panel two units
    ' larger, which in turn updates LabelName through FlowLayoutPanel1_FontChanged.
    FlowLayoutPanel1.Font = New Font(Me.Font.FontFamily, Me.Font.Size + 2)
  End Sub

#End Region

#Region "User interface state"

  Private Sub FormMain_LocationChanged(sender As Object, e As EventArgs) Handles Me.LocationChanged
    If Not Loaded Then Exit Sub
    ' Only Normal-state bounds are saved, so maximised or minimised bounds never replace the
    ' restore position.
    If Me.WindowState <> FormWindowState.Normal Then Exit Sub
    My.Settings.Location = Me.Location
  End Sub

  Private Sub FormMain_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
    If Not Loaded Then Exit Sub
    If Me.WindowState <> FormWindowState.Normal Then Exit Sub
    My.Settings.Size = Me.Size
  End Sub

  Private Sub SplitContainer1_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplitContainer1.SplitterMoved
    If Not Loaded Then Exit Sub
    My.Settings.SplitterDistance = SplitContainer1.SplitterDistance
  End Sub

  Private Sub ListView1_ColumnWidthChanged(sender As Object, e As ColumnWidthChangedEventArgs) Handles ListView1.ColumnWidthChanged
    If Not Loaded Then Exit Sub
    ' Builds keys "ColumnWidth0" to "ColumnWidth2", so each column's width goes to its own
    ' setting.
    My.Settings("ColumnWidth" & e.ColumnIndex.ToString) = ListView1.Columns(e.ColumnIndex).Width
  End Sub


#End Region

End Class
