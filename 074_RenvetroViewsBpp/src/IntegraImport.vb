' Lets the user find an industry by keywords, pick one of its sales ranges from
' IndustryReports.xml, compare that range's ratios with the planned figures, and copy the ratios
' into a range item. Control runs from a search (from Init or the search button) into
' SearchResultList, whose matches fill SearchListBox. Picking an industry fills AnnualSalesCombo
' with its ranges, and picking a range stores it in the IndustryRange field and calls ShowProfile.
' ImportButton_Click writes that same IndustryRange into IntegraRangeItem and saves it.
' ResourceFactory, PlannedRangeItem and IntegraRangeItem are set from outside and must be in place
' before the calls that read them.
Imports Renvetro.Data
Imports Renvetro.Factory
Imports Renvetro.Tables
Imports Renvetro.Forecaster.Cfx.Interfaces
Imports Renvetro.Forecaster


''' <summary>
''' Init is the IHydratable entry point and reads the public fields below, so they need values
''' before it runs. PropertyChanged is raised by name only for "SearchValue" and "RatiosImport",
''' never from the property setters.
''' </summary>
Public Class IntegraImport : Inherits System.Windows.Forms.UserControl
    Implements Xamlish.IHydratable, ComponentModel.INotifyPropertyChanged

#Region "Component Properties"
    Public ResourceFactory As IResourceFactory
    ''' <summary>
    ''' Passes straight through to InstructionsHtmlView, so the text lives only in that view.
    ''' </summary>
    Public Property [Html]() As String
        Get
            Return InstructionsHtmlView.Html
        End Get
        Set(ByVal value As String)
            InstructionsHtmlView.Html = value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes SearchTextBox directly; setting it neither runs a search nor raises
    ''' PropertyChanged, since only Init and the search button do.
    ''' </summary>
    Public Property SearchValue() As String
        Get
            Return SearchTextBox.Text
        End Get
        Set(ByVal value As String)
            SearchTextBox.Text = value
        End Set
    End Property
    ''' <summary>
    ''' Search source; Init fills it from IndustryReports.xml through ResourceFactory when it is
    ''' left Nothing.
    ''' </summary>
    Public Industries As Industries
    ''' <summary>
    ''' Target of ImportButton_Click: its Rows(n).Column001 cells receive the chosen industry
    ''' ratios, and then it is saved.
    ''' </summary>
    Public IntegraRangeItem As RangeItem
    ''' <summary>
    ''' Source of the planned figures that ShowProfile reads from Rows(n).Column033; it is needed
    ''' before any ShowProfile call, including the one Init makes when SearchValue is empty.
    ''' </summary>
    Public PlannedRangeItem As RangeItem
    ''' <summary>
    ''' When True, ReplaceNonProfit swaps "Sales" wording for "Funding" and ShowProfile relabels the
    ''' growth row.
    ''' </summary>
    Public NonProfit As Boolean


    Public Sub Init() Implements Xamlish.IHydratable.Init
        ' Without industries given, the search lists the product's own, as IndustryReports.xml holds them.
        If Industries Is Nothing Then Industries = ResourceFactory.GetObject(Of Industries)("IndustryReports.xml", "/IndustryReports/Industries")
        ' A preset SearchValue shows its matches at once; otherwise the rows are filled from the
        ' default IndustryRange, so the planned figures still appear.
        If Not String.IsNullOrEmpty(SearchValue) Then
            SearchGo()
        Else
            ShowProfile()
        End If

        ' Each description passes through ReplaceNonProfit, so nonprofit plans see "Funding"
        ' wording.
        SalesGrowth.IndustryDesciption = ReplaceNonProfit("Sales Growth indicates the percentage change in average sales compared to the prior year.")
        AccountsReceivable.IndustryDesciption = ReplaceNonProfit("Accounts Receivable refers to money owed to you, normally owed by customers who have been billed but haven't paid. This is an asset, but it absorbs cash because usually this money was recorded as sales and is not yet in the bank.")
        Inventory.IndustryDesciption = ReplaceNonProfit("Inventory is goods and materials you own as products to be sold or materials to be assembled or manufactured. Inventory is an asset, but it also absorbs working capital and has an impact on cash flow. For this ratio, lower is better, as long as your assumptions are realistic.")
        LongtermAssets.IndustryDesciption = ReplaceNonProfit("Long-term Assets are normally land, buildings, and business equipment that last more than five years.")
        GrossMargin.IndustryDesciption = ReplaceNonProfit("Gross Margin Percent is calculated by subtracting Cost of Sales from Sales and then dividing the result by Sales. A 30% Gross Margin, for example, means that the Cost of Sales is about 70%. Higher is better for this ratio because it affects profitability.")
        SGAExp.IndustryDesciption = ReplaceNonProfit("For most businesses, Sales, General, and Administrative Expenses (SGA) is the same as total operating expenses.  Lower is better for this ratio because operating expenses affect profitability.")
        AdvertisingExpenses.IndustryDesciption = ReplaceNonProfit("Lower is better for this ratio because marketing expenses affect profitability.")
        ProfitBefore.IndustryDesciption = ReplaceNonProfit("Higher is better for this ratio because this measures profitability.")
        Current.IndustryDesciption = ReplaceNonProfit("The Current Ratio shows Current Assets divided by Current Liabilities. Higher is better for this ratio because this measures assets available to cover debts.")
        Quick.IndustryDesciption = ReplaceNonProfit("The Quick Ratio subtracts Inventory from Current Assets and then divides the result by Current Liabilities. This gives an indication of financial health and ability to meet debt obligations. Higher is better for this ratio, because this measures assets available to cover debts.")
        TotalDebtAssets.IndustryDesciption = ReplaceNonProfit("This is normally called Debt to Assets, and it is the most common measure of indebtedness in companies. Lower is better, at least from a banker's point of view. Bank loan contracts frequently specify maximum Debt/Asset ratios allowed.")
        PretaxAssets.IndustryDesciption = ReplaceNonProfit("This ratio divides pre-tax profits by total assets. The higher the better, as long as it is realistic. Assets absorb capital, so it is better, in theory at least, to produce more profit using fewer assets, if you can. The database shows you the average performance for your industry. This is a good measure of profitability and assets management.")
        PretaxNetWorth.IndustryDesciption = ReplaceNonProfit("The Return on Net Worth compares profits to capital. Your pre-tax return is the same as pretax profits, and Net Worth is Assets less Liabilities. In this case higher is better, as long as it's realistic.")
    End Sub

    ''' <summary>
    ''' Case-sensitive replace of these two spellings only, so "Sales Growth" becomes "Funding
    ''' Growth" and "Cost of Sales" becomes "Cost of Funding", while "SALES" would stay; with
    ''' NonProfit False the text comes back unchanged.
    ''' </summary>
    Private Function ReplaceNonProfit(ByVal Text As String) As String
        Dim NewText As String = Text
        If NonProfit Then
            NewText = NewText.Replace("Sales", "Funding")
            NewText = NewText.Replace("sales", "funding")
        End If
        Return NewText
    End Function


#Region "Members"
    ''' <summary>
    ''' Set True on the first import and left True; the change is announced once through
    ''' PropertyChanged.
    ''' </summary>
    Public RatiosImport As Boolean

#End Region

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

#End Region

#Region "Component Methods"

#Region "Search"
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click

        ' The change is raised before searching, so listeners learn of the typed text even though
        ' the SearchValue setter raises nothing.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("SearchValue"))
        SearchGo()
    End Sub


    ''' <summary>
    ''' Rebinds SearchListBox to a fresh SearchResultList built from the current text; ValueMember
    ''' is set before DataSource so SelectedValue returns each result's Value.
    ''' </summary>
    Private Sub SearchGo()
        Dim reslts As New SearchResultList(SearchValue, Industries)
        ' An empty result gets one placeholder whose Value is Nothing, so selecting it leaves
        ' SelectedValue Nothing and SearchListBox_SelectedIndexChanged does nothing.
        If reslts.Count = 0 Then
            Dim res As New SearchResult("No results found", Nothing)
            reslts.Add(res)
        End If
        Me.SearchListBox.DataBindings.Clear()
        Me.SearchListBox.ValueMember = "Value"
        Me.SearchListBox.DataSource = reslts
        Me.SearchListBox.DisplayMember = "Name"

    End Sub
#End Region

    ''' <summary>
    ''' Left-pads with zeros and keeps the last four characters: 23 gives "000023" and then "0023",
    ''' while 12345 gives "2345". The result becomes the Id in the IndustryReport XPath.
    ''' </summary>
    Private Function Ticks(ByVal Text As Object) As String
        Dim ticked As String
        ticked = "0000" & CStr(Text)
        Ticks = ticked.Substring(ticked.Length - 4)
    End Function

    Private Sub SearchListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchListBox.SelectedIndexChanged
        ' This check skips the "No results found" placeholder and a cleared list.
        If SearchListBox.SelectedValue IsNot Nothing Then
            Dim selectedIndustry As Industry
            selectedIndustry = CType(SearchListBox.SelectedValue, Industry)
            Dim ticked As String = Ticks(selectedIndustry.SicCode)

            With Me.AnnualSalesCombo
                Dim searchres As SearchResult
                .Items.Clear()
                .ValueMember = "Value"
                ' Each IndustryRange under the report whose Id equals the padded SicCode becomes
                ' one combo entry, labelled by its Description.
                For Each irange As IndustryRange In Me.ResourceFactory.GetObject(Of List(Of IndustryRange))("IndustryReports.xml", String.Concat("/IndustryReports/IndustryReport[@Id='", ticked, "']"), Nothing)
                    searchres = New SearchResult()
                    searchres.Value = irange
                    searchres.Name = irange.Description
                    .Items.Add(searchres)
                Next
                .DisplayMember = "Name"
                ' Selecting the first entry raises AnnualSalesCombo_SelectedIndexChanged, which
                ' loads that range and refreshes the profile.
                .SelectedIndex = 0
            End With
            selectedIndustry = Nothing
            ' Import and range choice stay unavailable until an industry with a real value is
            ' picked.
            Me.ImportButton.Enabled = True
            Me.AnnualSalesCombo.Enabled = True
        End If

    End Sub
#End Region

    Private Sub AnnualSalesCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnnualSalesCombo.SelectedIndexChanged
        ' The combo holds SearchResult wrappers, so the IndustryRange is unwrapped from Value;
        ' every later ShowProfile and import uses this field.
        IndustryRange = CType(Me.AnnualSalesCombo.Items(Me.AnnualSalesCombo.SelectedIndex), SearchResult).Value
        ShowProfile()
    End Sub


    ''' <summary>
    ''' Starts as an empty IndustryRange so ShowProfile can run from Init before any range is
    ''' picked.
    ''' </summary>
    Private IndustryRange As IndustryRange = New IndustryRange
    ''' <summary>
    ''' Any value CType cannot turn into a Decimal, such as a non-numeric string, yields 0 instead
    ''' of an exception, so a bad planned cell shows as 0.
    ''' </summary>
    Private Function ConvertToDecimal(ByVal obj As Object) As Decimal
        Try
            Return CType(obj, Decimal)
        Catch ex As Exception
            Return 0D
        End Try

    End Function
    ''' <summary>
    ''' Each display row pairs a planned figure from a fixed PlannedRangeItem row with one
    ''' IndustryRange field. These row indices follow the planned table layout, which differs from
    ''' the IntegraRangeItem layout used by the import.
    ''' </summary>
    Private Sub ShowProfile()
        'Import Data to display
        SalesGrowth.Rowlabel = IIf(NonProfit, "Funding Growth", "Sales Growth")
        ' Only the planned side goes through ConvertToDecimal; industry values are assigned
        ' directly from IndustryRange.
        SalesGrowth.Planned = ConvertToDecimal(PlannedRangeItem.Rows(3).Column033)
        SalesGrowth.Industry = IndustryRange.ig

        AccountsReceivable.Planned = ConvertToDecimal(PlannedRangeItem.Rows(6).Column033)
        AccountsReceivable.Industry = IndustryRange.arn

        Inventory.Planned = ConvertToDecimal(PlannedRangeItem.Rows(7).Column033)
        Inventory.Industry = IndustryRange.i

        LongtermAssets.Planned = ConvertToDecimal(PlannedRangeItem.Rows(14).Column033)
        LongtermAssets.Industry = IndustryRange.ltd

        GrossMargin.Planned = ConvertToDecimal(PlannedRangeItem.Rows(20).Column033)
        GrossMargin.Industry = IndustryRange.gm

        SGAExp.Planned = ConvertToDecimal(PlannedRangeItem.Rows(21).Column033)
        SGAExp.Industry = IndustryRange.sga

        AdvertisingExpenses.Planned = ConvertToDecimal(PlannedRangeItem.Rows(22).Column033)
        AdvertisingExpenses.Industry = IndustryRange.a

        ProfitBefore.Planned = ConvertToDecimal(PlannedRangeItem.Rows(23).Column033)
        ProfitBefore.Industry = IndustryRange.pti

        Current.Planned = ConvertToDecimal(PlannedRangeItem.Rows(26).Column033)
        Current.Industry = IndustryRange.cr

        Quick.Planned = ConvertToDecimal(PlannedRangeItem.Rows(27).Column033)
        Quick.Industry = IndustryRange.qr

        TotalDebtAssets.Planned = ConvertToDecimal(PlannedRangeItem.Rows(28).Column033)
        TotalDebtAssets.Industry = IndustryRange.tdta

        PretaxAssets.Planned = ConvertToDecimal(PlannedRangeItem.Rows(29).Column033)
        PretaxAssets.Industry = IndustryRange.ptroa

        PretaxNetWorth.Planned = ConvertToDecimal(PlannedRangeItem.Rows(30).Column033)
        PretaxNetWorth.Industry = IndustryRange.ptroe


    End Sub
    Private Sub WhatsLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles WhatsLink.LinkClicked
        Dim popup As New Renvetro.HtmlContent.Popup
        popup.PopupText = "This is your projected annual sales"
        popup.Show()
    End Sub

    Private Sub ImportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportButton.Click
        'Map Data to IntegraImportName
        With Me.IndustryRange

            ' Row indices here follow the IntegraRangeItem layout (ig is row 0 here but planned
            ' row 3), so a row added to one map needs its own index in the other. ppen and tcl are
            ' written here but not shown by ShowProfile.
            IntegraRangeItem.Rows(0).Column001 = .ig
            IntegraRangeItem.Rows(3).Column001 = .arn
            IntegraRangeItem.Rows(4).Column001 = .i
            IntegraRangeItem.Rows(7).Column001 = .ppen
            IntegraRangeItem.Rows(10).Column001 = .tcl
            IntegraRangeItem.Rows(11).Column001 = .ltd
            IntegraRangeItem.Rows(17).Column001 = .gm
            IntegraRangeItem.Rows(18).Column001 = .sga
            IntegraRangeItem.Rows(19).Column001 = .a
            IntegraRangeItem.Rows(20).Column001 = .pti
            IntegraRangeItem.Rows(23).Column001 = .cr
            IntegraRangeItem.Rows(24).Column001 = .qr
            IntegraRangeItem.Rows(25).Column001 = .tdta
            IntegraRangeItem.Rows(26).Column001 = .ptroe
            IntegraRangeItem.Rows(27).Column001 = .ptroa
            'Save Range Item
            IntegraRangeItem.Save()
        End With

        ' The guard limits the event to the first import; later imports only save and refresh.
        If Not RatiosImport Then
            RatiosImport = True
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("RatiosImport"))
        End If

        'Display Data to User
        ShowProfile()

        'Alert With Message
        MessageBox.Show("Import Complete")


    End Sub


    ''' <summary>
    ''' The labels grow 4 points and the group box 1 point over the control's font, so 8.25 pt gives
    ''' 12.25 pt and 9.25 pt, always in regular style.
    ''' </summary>
    Private Sub IntegraImport_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        SelectIndustryLabel.Font = GetFont(Font, 4)
        IndustrySearchLabel.Font = GetFont(Font, 4)
        GroupBox1.Font = GetFont(Font, 1)
    End Sub
    ''' <summary>
    ''' Builds a font of the same family at the offset size in the requested style; if the family
    ''' rejects that style with ArgumentException, it retries with the source font's own style.
    ''' </summary>
    Private Shared Function GetFont(ByVal Font As Font, ByVal SizeOffset As Integer, Optional ByVal Style As FontStyle = FontStyle.Regular) As Font
        Try
            Return New Font(Font.FontFamily, Font.Size + SizeOffset, Style)
        Catch ex As ArgumentException
            Return New Font(Font.FontFamily, Font.Size + SizeOffset, Font.Style)
        End Try
    End Function
    ''' <summary>
    ''' Result list that runs the search in its keyword constructor; the empty constructor leaves
    ''' Keywords and Industries unset and searches nothing.
    ''' </summary>
    Private Class SearchResultList : Inherits List(Of SearchResult)
        Public Keywords As String
        Public Industries As Industries
        Public Sub New(ByVal Keywords As String, ByVal Industries As Industries)
            Me.Keywords = Keywords
            Me.Industries = Industries
            Me.Search()
        End Sub
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Turns the text into match words and adds each Industry whose Contains accepts them,
        ''' named by its Naic. For "Auto-Parts &amp; stores", the punctuation and spaces become
        ''' spaces, giving "Auto Parts   stores"; splitting yields "Auto", "Parts", two empty
        ''' strings and "stores", and the kept words are Auto, Part, Parts, store, stores.
        ''' </summary>
        Public Sub Search()
            Dim keyword As String = Me.Keywords
            Dim nonchars As String = ""
            For Each ch As Char In Me.Keywords
                ' nonchars records the characters already handled, since one Replace already
                ' clears every occurrence of a character.
                If Not Char.IsLetterOrDigit(ch) AndAlso Not nonchars.Contains(ch) Then
                    keyword = keyword.Replace(ch, " "c)
                    nonchars &= ch
                End If
            Next
            Dim ktemp As String = keyword.Trim
            Dim ks As String() = ktemp.Split(" ")
            Dim keptWords As String = ""
            For Each k As String In ks
                ' Stop words are matched case-sensitively, so "And" survives; the length test also
                ' drops the empty pieces left by runs of spaces.
                If Not k = "and" AndAlso Not k = "or" AndAlso Not k = "the" AndAlso k.Length > 1 Then
                    ' A word ending in lowercase "s" also contributes its form without the "s",
                    ' placed before it, so both plural and singular can match.
                    If k.EndsWith("s") Then keptWords &= (" " & k.Substring(0, k.Length - 1))
                    keptWords &= " " & k
                End If
            Next
            ktemp = keptWords.Trim
            ks = ktemp.Split(" ")

            For Each candidate As Industry In Me.Industries
                If candidate.Contains(ks) Then Me.Add(New SearchResult(candidate.Naic, candidate))
            Next
        End Sub

    End Class
    ''' <summary>
    ''' Name and value pair that list controls bind through DisplayMember "Name" and ValueMember
    ''' "Value". Value holds an Industry in SearchListBox, an IndustryRange in AnnualSalesCombo, or
    ''' Nothing for the placeholder.
    ''' </summary>
    Private Class SearchResult
        Private _name As String
        Private _value As Object
        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal newName As String)
                _name = newName
            End Set
        End Property
        Public Property Value() As Object
            Get
                Return _value
            End Get
            Set(ByVal newValue As Object)
                _value = newValue
            End Set
        End Property
        ''' <summary>
        ''' The parameters share the fields' names, so Me. is what reaches the fields.
        ''' </summary>
        Public Sub New(ByVal _name As String, ByVal _value As Object)
            Me._name = _name
            Me._value = _value
        End Sub
        Public Sub New()

        End Sub
    End Class
End Class
