' Edits the publishing options of one section item. The Item setter fills in missing numbering and
' page setup, binds the check boxes to the item, and fills three combo boxes from enum lists
' before selecting the item's values. The selection handlers write each choice back to the item,
' and the orientation handler also raises AfterUXChange. IsPremier should be set before Item,
' because only the Item setter reads it to build the table view list.
Imports System.Windows.Forms

Partial Public Class GeneralSettingsControl
  Public Event AfterUXChange(sender As Object, item As SectionItem)

  Private WithEvents _item As SectionItem

  Public Property Item() As SectionItem
    Get
      Return _item
    End Get
    Set(ByVal value As Renvetro.Data.Sections.SectionItem)
      ' Item reads as Nothing while the controls are rebound, so the SelectedIndexChanged handlers
      ' skip writing while data sources and selections are being set; the new item is stored only
      ' at the end.
      _item = Nothing
      If value IsNot Nothing Then
        ' A missing numbering is created as visible, so the check box always has an object to bind
        ' to.
        If value.Numbering Is Nothing Then
          value.Numbering = New ItemNumbering
          value.Numbering.Visible = True
        End If

        uxItemNumbering.DataBindings.Clear()
        uxItemNumbering.DataBindings.Add(New Binding("Checked", value.Numbering, "Visible"))

        uxIncludeSection.DataBindings.Clear()
        uxIncludeSection.DataBindings.Add(New Binding("Checked", value, "IncludeSection"))
        uxIncludeSection.Text = "Include the '" & value.Title & "' section when publishing"

        uxInclude2ndYearTables.DataBindings.Clear()
        uxInclude2ndYearTables.DataBindings.Add(New Binding("Checked", value, "Include2ndYearTables"))

        uxInclude2ndYearCharts.DataBindings.Clear()
        uxInclude2ndYearCharts.DataBindings.Add(New Binding("Checked", value, "Include2ndYearCharts"))

        ' A missing page setup defaults to landscape, and later steps read PageSetup without a
        ' null check.
        If value.PageSetup Is Nothing Then
          value.PageSetup = New PageSetup
          value.PageSetup.PageOrientation = PageSetup.Orientation.Landscape
        End If
        uxPageOrientation.DisplayMember = "DisplayText"
        uxPageOrientation.ValueMember = "Value"
        uxPageOrientation.DataSource = ConvertEnumForBinding.CreateList(PageSetup.Orientation.Portrait)
        uxPageOrientation.SelectedValue = value.PageSetup.PageOrientation

        uxMonthlyTablesView.DisplayMember = "DisplayText"
        uxMonthlyTablesView.ValueMember = "Value"

        Dim ret As List(Of ConvertEnumForBinding.EnumerationValue) = Nothing
        ret = ConvertEnumForBinding.CreateList(PublishTableView.PlanBody)
        ' The loop exits right after the removal, because a List that changes during For Each
        ' would throw on the next step.
        If IsPremier = False Then
          For Each itm As ConvertEnumForBinding.EnumerationValue In ret
            If itm.Value = PublishTableView.AppendixQuartersAndYears Then
              ret.Remove(itm)
              Exit For
            End If
          Next
        End If
        uxMonthlyTablesView.DataSource = ret

        'do some protection 
        If value.TableView = PublishTableView.AppendixQuartersAndYears AndAlso IsPremier = False Then
          value.TableView = PublishTableView.AppendixMonthsAndYears
        End If

        uxMonthlyTablesView.SelectedValue = value.TableView

        uxPageBreaking.DisplayMember = "DisplayText"
        uxPageBreaking.ValueMember = "Value"
        uxPageBreaking.DataSource = ConvertEnumForBinding.CreateList(PublishPageBreaking.None)
        uxPageBreaking.SelectedValue = value.PageBreaking

      End If

      _item = value
    End Set
  End Property

  Private Sub uxPageBreaking_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxPageBreaking.SelectedIndexChanged
    If Item IsNot Nothing Then
      Item.PageBreaking = CType(uxPageBreaking.SelectedValue, PublishPageBreaking)
    End If
  End Sub

  Private Sub uxPageOrientation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxPageOrientation.SelectedIndexChanged
    If Item IsNot Nothing Then
      ' The old orientation is compared before it is overwritten. For example, going from Portrait
      ' to Landscape gives True, but picking Landscape again gives False.
      Dim change As Boolean = Not (Item.PageSetup.PageOrientation = uxPageOrientation.SelectedValue)
      Item.PageSetup.PageOrientation = CType(uxPageOrientation.SelectedValue, PageSetup.Orientation)
      OnAfterUXChange()
      ' The table view is reset only when the orientation really changes to a non-portrait value.
      If Item.PageSetup.PageOrientation <> PageSetup.Orientation.Portrait Then
        If change = True Then
          ' This also fires the table view handler, which stores AppendixMonthsAndYears in Item.TableView.
          uxMonthlyTablesView.SelectedValue = PublishTableView.AppendixMonthsAndYears
        End If
      End If
    End If
  End Sub

  Private Sub uxMonthlyTablesView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxMonthlyTablesView.SelectedIndexChanged
    If Item IsNot Nothing Then
      Item.TableView = CType(uxMonthlyTablesView.SelectedValue, PublishTableView)
    End If
  End Sub

  Public _isPremier As Boolean = False
  ''' <summary>
  ''' Setting this only shows or hides uxPremierItems. It does not rebuild the table view list of an
  ''' item that is already loaded.
  ''' </summary>
  Public Property IsPremier() As Boolean
    Get
      Return _isPremier
    End Get
    Set(ByVal value As Boolean)
      _isPremier = value
      uxPremierItems.Visible = value
    End Set
  End Property

  Public _allow2ndYear As Boolean = False
  Public Property Allow2ndYear() As Boolean
    Get
      Return _allow2ndYear
    End Get
    Set(ByVal value As Boolean)
      _allow2ndYear = value
      ' When second year is allowed, the tables box stays disabled for portrait items, while the
      ' charts box always follows the flag.
      If value = True AndAlso Item IsNot Nothing AndAlso Item.PageSetup.PageOrientation = PageSetup.Orientation.Portrait Then
        uxInclude2ndYearTables.Enabled = False
      Else
        uxInclude2ndYearTables.Enabled = value
      End If
      uxInclude2ndYearCharts.Enabled = value
      ' This is raised on every set, even when the value is unchanged.
      OnAfterUXChange()
    End Set
  End Property

  Private Sub OnAfterUXChange()
    ' Item may be Nothing here if no item has been loaded.
    RaiseEvent AfterUXChange(Me, Item)
  End Sub

End Class
