' Hosts an editable grid bound to a range item's selected rows, with an optional HTML block above
' it and an optional insert button below it. Callers set the public fields (RangeItem,
' ColumnSettings, GridSettings, Html and the starting dates) and then call Init, which builds one
' column per ColumnDefinition, binds the grid and lays out the controls. CellBeginEdit caches a
' cell's value, and CellEndEdit compares against it and saves the range item once the edit has
' completed. Rows are inserted and removed through RangeItem.SelectedRows, and the remove button
' column is shown only while more than two rows exist.
Imports Renvetro.Tables
Imports Renvetro.Xamlish
Imports Renvetro.Views
Imports Renvetro.Data

Public Partial Class GridBase
    Inherits UserControl
    Implements IEditableView, IHydratable

#Region "Delared Variables"

    Private GridData As DataTable

    Private _Title As String

    ''' <summary>
    ''' StartingYear and StartingMonth feed the dated column headers that Init builds when
    ''' DateSetting is True.
    ''' </summary>
    Public StartingYear As Integer
    Public StartingMonth As Integer

    ''' <summary>
    ''' Chooses the header style for dated columns: True gives year or fiscal-year numbers, and
    ''' False gives a running "Year n" count.
    ''' </summary>
    Public DateSetting As Boolean = True
    ''' <summary>
    ''' Selects which save call SaveRangeItem makes on the range item.
    ''' </summary>
    Public SaveOptimized As Boolean = True
    ''' <summary>
    ''' Init walks this list as ColumnDefinition items and adds one grid column per entry, in list
    ''' order.
    ''' </summary>
    Public ColumnSettings As New List(Of Object)
    Public GridSettings As New GridDefinition

    ''' <summary>
    ''' Must be set before Init, which exits without building anything when it is Nothing. The
    ''' grid's data source, saving and row insert and remove all go through it.
    ''' </summary>
    Public RangeItem As Tables.RangeItem
    ''' <summary>
    ''' When this is Nothing, Init hides the HTML view.
    ''' </summary>
    Public Html As String

    ''' <summary>
    ''' Remove is checked before Forecast, so an entry with both flags becomes a remove button. Only
    ''' entries with neither flag become text columns.
    ''' </summary>
    Public Class ColumnDefinition
        ''' <summary>
        ''' A positive Index binds the column to the data property "Column" plus the three-digit
        ''' index. Zero or less leaves the column unbound.
        ''' </summary>
        Public Index As Integer
        Public [ReadOnly] As Boolean = False
        Public HeaderText As String
        ''' <summary>
        ''' SByte.MinValue means the column has no date. Any other value is a year offset added to
        ''' StartingYear for the header.
        ''' </summary>
        Public [Date] As SByte = SByte.MinValue
        Public MinimumWidth As Integer = 5
        Public Remove As Boolean = False
        Public Forecast As Boolean = False
        ''' <summary>
        ''' Shown as the null-value text of an unbound column, that is one whose Index is not
        ''' positive.
        ''' </summary>
        Public Text As String
    End Class

    Public Class GridDefinition
        Public Insert As Boolean = False
    End Class

    ''' <summary>
    ''' Pads with two zeros and keeps the last three characters: 7 gives "007", 12 gives "0012" and
    ''' then "012", and 123 gives "123". CellFormatting reads these three characters back.
    ''' </summary>
    Private Function GetStringIndex(ByVal Index As Integer) As String
        Dim SendBack As String = "00" & Index
        Return SendBack.Substring(SendBack.Length - 3)
    End Function

#End Region

    Private Sub HtmlView1_HeightChanged1(sender As Object, e As EventArgs) Handles HtmlView1.HeightChanged

        RefreshHeight()

    End Sub

    ''' <summary>
    ''' Places the grid 5 pixels below the HTML view at the full control width, and places the
    ''' insert button, if it was added, 5 pixels below the grid.
    ''' </summary>
    Private Sub RefreshHeight()


        With HtmlView1

            DataGridView1.Top = .Height + 5
            DataGridView1.Width = Me.Width

            If Me.Controls.Contains(InsertButton1) Then

                With DataGridView1

                    InsertButton1.Top = .Top + .Height + 5

                End With

            End If

        End With


    End Sub

    ''' <summary>
    ''' Shows the remove buttons only while more than two rows exist, matching the count check in
    ''' TryRemoveRow.
    ''' </summary>
    Private Sub RemoveVisible()

        Dim RemoveColumn As DataGridViewColumn = DataGridView1.Columns.Item("RemoveColumn")
        If RemoveColumn IsNot Nothing Then
            RemoveColumn.Visible = RangeItem.SelectedRows.Count > 2
        End If

    End Sub


#Region "Cell Editing"

    Private CellValueCache As Object

    Private Sub DataGridView1_CellBeginEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGridView1.CellBeginEdit

        ' Kept so that CellEndEdit can tell whether the edit actually changed the value.
        CellValueCache = DirectCast(sender, DataGridView).Rows(e.RowIndex).Cells(e.ColumnIndex).Value

    End Sub

    Private Sub DataGridView1_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick

    End Sub

    Private Sub DataGridView1_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit

        Dim Grid As System.Windows.Forms.DataGridView = DirectCast(sender, System.Windows.Forms.DataGridView)

        If Grid IsNot Nothing Then

            Dim Row As DataGridViewRow = Grid.Rows(e.RowIndex)

            If Row IsNot Nothing Then

                Dim Cell As DataGridViewCell = Row.Cells(e.ColumnIndex)

                If Cell IsNot Nothing Then

                    Dim NewCellValue As Object = Cell.Value
                    ' A cell left as Nothing does not trigger a save here. The save rebinds the grid, so
                    ' it waits until the grid's EndEdit, still running, is done with the current cell.
                    If NewCellValue IsNot Nothing AndAlso Not NewCellValue.Equals(CellValueCache) Then BeginInvoke(New MethodInvoker(AddressOf SaveRangeItem))

                End If

            End If

        End If

    End Sub

    Private Sub InsertButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsertButton1.Click

        ' The new row always goes after the last selected row. The first cell of the grid's last
        ' row is then selected, so focus lands on the new row.
        Dim OldRow As IRow = RangeItem.SelectedRows.Item(RangeItem.SelectedRows.Count - 1)
        Dim NewRow As IRow = RangeItem.SelectedRows.InsertAfter(OldRow)
        RemoveVisible()

        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells.Item(0).Selected = True

    End Sub

    ''' <summary>
    ''' Set by CellEnter and read by TryRemoveRow, which runs on a mouse click or a space key press
    ''' in the remove column.
    ''' </summary>
    Private CellFocused As Boolean
    Private RowFocus As Integer
    Private ColFocus As Integer
    Private ColNameFocus As String

    Private Sub TryRemoveRow()

        ' RowFocus is a grid row index used as a position in SelectedRows, which works because the
        ' grid is bound directly to SelectedRows. Nothing is removed while two or fewer rows
        ' remain.
        If CellFocused AndAlso ColNameFocus = "RemoveColumn" Then

            If RangeItem.SelectedRows.Count > 2 Then RangeItem.SelectedRows.Remove(RowFocus)
            RemoveVisible()

        End If

    End Sub

    Private Sub DataGridView1_CellMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseClick

        TryRemoveRow()

    End Sub

    Private Sub DataGridView1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DataGridView1.KeyPress

        If e.KeyChar.Equals(" "c) Then TryRemoveRow()

    End Sub

    Private Sub DataGridView1_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEnter

        ' Header cells report an index of -1. Entering one clears the focus flag, so a click there
        ' cannot remove a row.
        If e.ColumnIndex > -1 AndAlso e.RowIndex > -1 Then
            ColFocus = e.ColumnIndex
            RowFocus = e.RowIndex
            ColNameFocus = DataGridView1.Columns(ColFocus).Name
            CellFocused = True
        Else
            CellFocused = False
        End If

    End Sub

    ''' <summary>
    ''' Gives the first column whatever width the other columns leave, minus 20. For a 600-wide grid
    ''' with 300 taken by the other columns, it becomes 280. A result of 100 or less is not applied,
    ''' and the column keeps its previous width.
    ''' </summary>
    Private Sub DataGridView1_SizeChanged(sender As Object, e As EventArgs) Handles DataGridView1.SizeChanged

        If DataGridView1.Columns.Count > 0 Then
            Dim OtherColumnWidth As Integer = 0

            For Each Column As DataGridViewColumn In DataGridView1.Columns

                If Column IsNot DataGridView1.Columns(0) Then
                    OtherColumnWidth += Column.Width
                End If

            Next

            With DataGridView1.Columns(0)
                Dim Width As Integer = DataGridView1.Width - OtherColumnWidth - 20

                If Width > 100 Then
                    .Width = Width
                End If

            End With
        End If

    End Sub

    Private Sub DataGridView1_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DataGridView1.CellFormatting

        ' Only bound columns have a DataPropertyName. Its last three characters are the index
        ' written by GetStringIndex, and subtracting one gives the zero-based cell in the source
        ' row, so "Column012" reads cell 11.
        If Not String.IsNullOrEmpty(DataGridView1.Columns(e.ColumnIndex).DataPropertyName) AndAlso IsNumeric(e.Value) Then

            e.Value = CType(e.Value, Double)

            Dim ColumnIndex As Integer
            Dim DataPropertyName As String = DataGridView1.Columns(e.ColumnIndex).DataPropertyName
            ColumnIndex = CInt(DataPropertyName.Substring(DataPropertyName.Length - 3)) - 1

            If Not RangeItem.SelectedRows.Item(e.RowIndex).Cells(ColumnIndex).NumberFormat Is Nothing Then

                Dim NumberFormat As String = RangeItem.SelectedRows.Item(e.RowIndex).Cells(ColumnIndex).NumberFormat.Text

                If Not String.IsNullOrEmpty(NumberFormat) Then

                    With DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex)

                        ' The stored format uses the current culture's currency separators, and
                        ' these steps rewrite it into the invariant "," and "." symbols that .NET
                        ' format strings use. For a culture with "." grouping and "," decimals,
                        ' "#.##0,00" becomes "#?##0,00" with a placeholder, then "#?##0.00", then
                        ' "#,##0.00". The placeholder keeps the group marks apart while the
                        ' decimal mark becomes ".".
                        With System.Globalization.CultureInfo.CurrentCulture.NumberFormat

                            If Not .CurrencyGroupSeparator = "," Then NumberFormat = NumberFormat.Replace(.CurrencyGroupSeparator, ChrW(0))
                            If Not .CurrencyDecimalSeparator = "." Then NumberFormat = NumberFormat.Replace(.CurrencyDecimalSeparator, ".")
                            NumberFormat = NumberFormat.Replace(ChrW(0), ",")

                        End With

                        .Style.Format = NumberFormat
                        .Style.Alignment = DataGridViewContentAlignment.MiddleRight

                    End With

                End If

            End If

        End If

    End Sub

#End Region

    Public Sub Save() Implements IEditableView.Save

        ' Commits any cell still being edited so that its value reaches the data before the save.
        DataGridView1.EndEdit()
        SaveRangeItem()

    End Sub

    Private Sub SaveRangeItem()

        If SaveOptimized Then
            ' RangeItem must be a DataItem here, or the cast throws.
            DirectCast(RangeItem, DataItem).SaveOptimized()
        Else
            DirectCast(RangeItem, DataItem).Save()
        End If

    End Sub

    Public Sub NavigationHandler(Sender As Object, EventArgs As NavigationEventArgs) Implements IView.NavigationHandler

    End Sub

    Public Event Navigate As NavigateDelegate Implements IEditableView.Navigate

    ''' <summary>
    ''' Each read returns a new empty collection, and any assignment is ignored.
    ''' </summary>
    Public Property Commands As Renvetro.Views.CommandCollection Implements Renvetro.Views.IView.Commands
        Get
            Return New CommandCollection
        End Get
        Set(value As Renvetro.Views.CommandCollection)
        End Set
    End Property

#Region "Build Grid"

    Public Overridable Sub Init() Implements IHydratable.Init

        ' Without a range item there is nothing to bind, so the grid is left unbuilt.
        If IsNothing(RangeItem) Then Exit Sub

        DirectCast(RangeItem, DataItem).AddToCache()

        ' Column and property setup is wrapped in BeginInit/EndInit and SuspendLayout so that the
        ' grid is not redrawn or laid out again after each change.
        DirectCast(DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()

        DataGridView1.AllowUserToAddRows = False
        DataGridView1.AllowUserToDeleteRows = False
        DataGridView1.AllowUserToResizeRows = False
        DataGridView1.AutoGenerateColumns = False
        DataGridView1.BackgroundColor = System.Drawing.Color.White
        DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        ' Headers start hidden and are turned on only by a column that has header text or a date.
        DataGridView1.ColumnHeadersVisible = False
        DataGridView1.BorderStyle = BorderStyle.None

        Dim YearCount As Integer = 0

        ' Each entry must be a ColumnDefinition, because any other object in ColumnSettings fails
        ' the cast.
        For Each Item As ColumnDefinition In ColumnSettings

            If Item.Remove Then

                Dim RemoveColumn As New DataGridViewButtonColumn
                With RemoveColumn
                    .HeaderText = ""
                    .Name = "RemoveColumn"
                    .ReadOnly = True
                    .Resizable = DataGridViewTriState.[False]
                    .Text = "Remove"
                    .UseColumnTextForButtonValue = True
                    .Width = 70
                End With
                DataGridView1.Columns.Add(RemoveColumn)

            ElseIf Item.Forecast Then

                Dim ForecastColumn As New DataGridViewButtonColumn
                With ForecastColumn
                    .HeaderText = ""
                    .Name = "ForecastColumn"
                    .ReadOnly = True
                    .Resizable = DataGridViewTriState.[False]
                    .Text = "F"
                    .UseColumnTextForButtonValue = True
                    .Width = 20
                End With
                DataGridView1.Columns.Add(ForecastColumn)

            Else
                Dim NewColumn As New DataGridViewTextBoxColumn

                If Item.Index > 0 Then
                    NewColumn.DataPropertyName = "Column" & GetStringIndex(Item.Index)
                ElseIf Not String.IsNullOrEmpty(Item.Text) Then
                    Dim TextStyle As New DataGridViewCellStyle
                    TextStyle.NullValue = Item.Text
                    NewColumn.DefaultCellStyle = TextStyle
                End If

                If Not String.IsNullOrEmpty(Item.HeaderText) Then

                    NewColumn.HeaderText = Item.HeaderText

                    DataGridView1.ColumnHeadersVisible = True


                Else

                    NewColumn.HeaderText = ""

                End If

                If Item.Date <> SByte.MinValue Then

                    If DateSetting Then

                        ' With StartingYear plus Date equal to N, a StartingMonth above 1 gives
                        ' "FY" followed by N+1, and otherwise just N. For example, StartingYear
                        ' 10, Date 2 and StartingMonth 4 give "FY13".
                        NewColumn.HeaderText = IIf(StartingMonth > 1, "FY", "") & (StartingYear + Item.Date + IIf(StartingMonth > 1, 1, 0))

                    Else

                        'Add Manually

                        YearCount += 1
                        ' Counts only dated columns, in list order, so the headers read "Year 1",
                        ' "Year 2" and so on.
                        NewColumn.HeaderText = "Year " & YearCount

                    End If

                    DataGridView1.ColumnHeadersVisible = True

                End If

                NewColumn.MinimumWidth = Item.MinimumWidth
                ' Unbound columns get an empty name, so only bound columns can be found by name.
                NewColumn.Name = NewColumn.DataPropertyName
                If Item.ReadOnly Then
                    NewColumn.ReadOnly = True
                Else
                    ' Editable columns get blue text to set them apart from read-only ones.
                    NewColumn.DefaultCellStyle.ForeColor = Drawing.Color.Blue
                End If

                DataGridView1.Columns.Add(NewColumn)
            End If

        Next


        DataGridView1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        ' Grid rows follow the order of SelectedRows one to one, and CellFormatting, TryRemoveRow
        ' and InsertButton1_Click all rely on this.
        DataGridView1.DataSource = RangeItem.SelectedRows
        DataGridView1.MultiSelect = False
        DataGridView1.Name = "DataGridView1"
        DataGridView1.RowHeadersVisible = False


        DataGridView1.Height = 200

        DataGridView1.TabIndex = 1

        DirectCast(DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)


        Controls.Add(HtmlView1)

        With HtmlView1
            .TabStop = False
            .Dock = DockStyle.Top
        End With

        Controls.Add(DataGridView1)

        DataGridView1.Left = 0

        If GridSettings.Insert Then
            Controls.Add(InsertButton1)
            With InsertButton1
                .Text = "Insert Row"
                .AutoSize = True
            End With
        End If

        If Not Html Is Nothing Then
            HtmlView1.Html = Html
        Else
            HtmlView1.Visible = False
        End If

        ' Bringing the grid to the front makes it dock after the HTML view, so with both docked to
        ' the top the grid sits below the HTML view.
        DataGridView1.BringToFront()
        DataGridView1.Dock = DockStyle.Top

        ' Runs after binding so that the remove column's visibility and the layout reflect the
        ' bound row count.
        RemoveVisible()
        RefreshHeight()

    End Sub

    Private Sub DataGridView1_DataBindingComplete(sender As Object, e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles DataGridView1.DataBindingComplete

        ' After each binding, selects the first editable cell of the first row, if the grid has
        ' any rows.
        If DataGridView1.Rows.Count > 0 Then

            For Each Column As DataGridViewColumn In DataGridView1.Columns
                If Not Column.ReadOnly Then
                    DataGridView1.Rows(0).Cells(Column.Index).Selected = True
                    Exit For
                End If
            Next

        End If

    End Sub

#End Region

End Class
