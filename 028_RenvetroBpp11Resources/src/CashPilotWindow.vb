' Provides a cash-planning window where the user tunes inventory, payment, collection and
' credit-sales settings of a plan document and compares the plan's charts before and after the
' change. After construction, the owner must call Init: it stores the document, enables the
' controls that the document's PlanSettings flags allow, remembers the starting values, loads them
' into the controls and passes each chart to ShowChart. Each control's change handler writes its
' value into the matching PlanSettings item and saves it. Changes from the numeric controls then
' restart Timer1, so the adjusted charts redraw once the user pauses. The shared Initializing flag
' stops these handlers from writing back while the code itself sets control values, in Init and in
' ButtonReset_Click.
#Region " using "

Imports Renvetro.Charts.CFX
Imports Renvetro.Data
Imports Renvetro.Document
Imports Renvetro.Document.Fenbetix
#End Region


#Region " CashPilotWindow "

Partial Public Class CashPilotWindow

#Region " constructor "

    Public Sub New()
        InitializeComponent()
    End Sub

#End Region
#Region " overloaded base class members "

    ''' <summary>
    ''' Each group box gets a font 2 points larger than its current font, so headings stand out from
    ''' the body text. The panel and the four charts take the form's font as it is.
    ''' </summary>
    Private Sub CashPilotWindow_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        GroupBox1.Font = New Font(GroupBox1.Font.FontFamily, GroupBox1.Font.Size + 2.0!)
        GroupBox2.Font = New Font(GroupBox2.Font.FontFamily, GroupBox2.Font.Size + 2.0!)
        GroupBox3.Font = New Font(GroupBox3.Font.FontFamily, GroupBox3.Font.Size + 2.0!)

        Panel2.Font = Me.Font
        ChartDisplay.Font = Me.Font
        ChartDisplay2.Font = Me.Font
        ChartDisplayAdjusted.Font = Me.Font
        ChartDisplayAdjusted2.Font = Me.Font
    End Sub

#End Region
#Region " private fields "

    ''' <summary>
    ''' Stays Nothing until Init runs. Every handler that reads it is guarded by Initializing,
    ''' except the reset button.
    ''' </summary>
    Private Document As Renvetro.Document.Fenbetix.IPlanDocument
    ''' <summary>
    ''' The five Original fields hold the values read in Init, or their fallback defaults.
    ''' ButtonReset_Click writes them back to the document and the controls.
    ''' </summary>
    Private OriginalCollectionDays As Integer
    Private OriginalSalesOnCreditPercent As Double
    Private OriginalInventoryOnHand As Double
    Private OriginalInventoryPurchase As Integer
    Private OriginalPaymentDelay As Integer

    ''' <summary>
    ''' Starts True so that ValueChanged events raised while the designer builds the controls return
    ''' early. At that point Document is still Nothing.
    ''' </summary>
    Private Initializing As Boolean = True

#End Region
#Region " Load "

    ''' <summary>
    ''' Setting Me.Font raises FontChanged, which resizes the group boxes and charts. With
    ''' FixedPanel set to Panel2, only Panel1 grows or shrinks when the split container is resized.
    ''' </summary>
    Private Sub CashPilotWindow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = System.Drawing.SystemFonts.IconTitleFont
        SplitContainer1.FixedPanel = FixedPanel.Panel2
    End Sub

#End Region
#Region " RefreshAdjustedChart "

    ''' <summary>
    ''' Redraws only the adjusted first- and second-year charts. The unadjusted pair is drawn once,
    ''' in Init.
    ''' </summary>
    Private Sub RefreshAdjustedChart()
        ShowChart(Document, "Cash", ChartDisplayAdjusted)
        ShowChart(Document, "Cash2ndYear", ChartDisplayAdjusted2)
    End Sub ' RefreshAdjustedChart

#End Region
#Region " Init "

    ''' <summary>
    ''' Must be called before the form is used, because every handler and the reset button depend on
    ''' Document.
    ''' </summary>
    Public Sub Init(ByVal Document As Renvetro.Document.Fenbetix.IPlanDocument)
        Me.Document = Document

        ' get settings

        Dim PlanSettings As Renvetro.Data.ISettingItemCollection
        Dim Setting As Renvetro.Data.NameValueItem

        PlanSettings = Document.ContentModel.Data.SettingGroups("PlanSettings")

        ' synch up settings with screen
        Setting = DirectCast(PlanSettings("Accrual"), Renvetro.Data.NameValueItem)
        ' When Accrual is off, every adjustment control and the reset button are disabled. When it
        ' is on, the Inventory flag controls the two inventory inputs and the Receivables flag
        ' controls the two receivables inputs. PaymentDelay and reset are always enabled in that
        ' case.
        If CType(Setting.Value, Boolean) Then
            Setting = DirectCast(PlanSettings("Inventory"), Renvetro.Data.NameValueItem)
            InventoryOnHand.Enabled = CType(Setting.Value, Boolean)
            InventoryPurchase.Enabled = CType(Setting.Value, Boolean)

            Setting = DirectCast(PlanSettings("Receivables"), Renvetro.Data.NameValueItem)
            CollectionDays.Enabled = CType(Setting.Value, Boolean)
            SalesOnCreditPercent.Enabled = CType(Setting.Value, Boolean)
            PaymentDelay.Enabled = True
            ButtonReset.Enabled = True
        Else
            ' No accrual settings so turn off
            Me.InventoryOnHand.Enabled = False
            Me.InventoryPurchase.Enabled = False
            Me.CollectionDays.Enabled = False
            Me.SalesOnCreditPercent.Enabled = False
            Me.PaymentDelay.Enabled = False
            ButtonReset.Enabled = False
        End If

        ' The year radio buttons can be used only when the plan has annual detail for a second
        ' year.
        Setting = DirectCast(PlanSettings("AnnualDetail"), Renvetro.Data.NameValueItem)
        RadioYear1.Enabled = CType(Setting.Value, Boolean)
        RadioYear2.Enabled = CType(Setting.Value, Boolean)


        Dim SettingItem As Renvetro.Data.SettingItem
        SettingItem = PlanSettings("InventoryOnHand")
        ' If reading or converting the stored value throws, a default is used: 1 for inventory on
        ' hand here, and 1000, 30, 60 and 0.25 for the settings below.
        Try
            OriginalInventoryOnHand = CType(DirectCast(SettingItem, Renvetro.Data.NameValueItem).Value, Double)
        Catch ex As Exception
            OriginalInventoryOnHand = 1
        End Try
        ' An in-range value is copied into the control. A value above the range is set to the
        ' control's Maximum; for example, with a Maximum of 90, a stored 120 shows as 90.
        If OriginalInventoryOnHand >= InventoryOnHand.Minimum AndAlso _
            OriginalInventoryOnHand <= InventoryOnHand.Maximum Then
            InventoryOnHand.Value = CType(OriginalInventoryOnHand, Decimal)
        ElseIf OriginalInventoryOnHand >= InventoryOnHand.Minimum Then
            InventoryOnHand.Value = InventoryOnHand.Maximum
        ElseIf OriginalInventoryOnHand >= InventoryOnHand.Maximum Then
            InventoryOnHand.Value = InventoryOnHand.Minimum
        End If

        SettingItem = PlanSettings("InventoryPurchase")
        Try
            OriginalInventoryPurchase = CType(CType(SettingItem, Renvetro.Data.NameValueItem).Value, Integer)
        Catch ex As Exception
            OriginalInventoryPurchase = 1000
        End Try
        ' The purchase amount goes into a text box rather than a numeric control, so no range
        ' check is made. It is validated later, in InventoryPurchase_Validated.
        InventoryPurchase.Text = OriginalInventoryPurchase.ToString

        SettingItem = PlanSettings("PaymentDelay")
        Try
            OriginalPaymentDelay = CType(CType(SettingItem, Renvetro.Data.NameValueItem).Value, Integer)
        Catch ex As Exception
            OriginalPaymentDelay = 30
        End Try
        If OriginalPaymentDelay >= PaymentDelay.Minimum AndAlso _
            OriginalPaymentDelay <= PaymentDelay.Maximum Then
            PaymentDelay.Value = CType(OriginalPaymentDelay, Decimal)
        ElseIf OriginalPaymentDelay >= PaymentDelay.Minimum Then
            PaymentDelay.Value = PaymentDelay.Maximum
        ElseIf OriginalPaymentDelay >= PaymentDelay.Maximum Then
            PaymentDelay.Value = PaymentDelay.Minimum
        End If

        SettingItem = PlanSettings("CollectionDays")
        Try
            OriginalCollectionDays = CType(CType(SettingItem, Renvetro.Data.NameValueItem).Value, Integer)
        Catch ex As Exception
            OriginalCollectionDays = 60
        End Try
        If OriginalCollectionDays >= CollectionDays.Minimum AndAlso _
            OriginalCollectionDays <= CollectionDays.Maximum Then
            CollectionDays.Value = CType(OriginalCollectionDays, Decimal)
        ElseIf OriginalCollectionDays >= CollectionDays.Minimum Then
            CollectionDays.Value = CollectionDays.Maximum
        ElseIf OriginalCollectionDays >= CollectionDays.Maximum Then
            CollectionDays.Value = CollectionDays.Minimum
        End If

        SettingItem = PlanSettings("SalesOnCreditPercent")
        Try
            OriginalSalesOnCreditPercent = CType(DirectCast(SettingItem, Renvetro.Data.NameValueItem).Value, Double)
        Catch ex As Exception
            OriginalSalesOnCreditPercent = 0.25
        End Try
        If OriginalSalesOnCreditPercent >= SalesOnCreditPercent.Minimum AndAlso _
            OriginalSalesOnCreditPercent <= SalesOnCreditPercent.Maximum Then
            ' The document stores a fraction but the control shows a percentage, so a stored 0.25
            ' is displayed as 25.
            SalesOnCreditPercent.Value = CType(OriginalSalesOnCreditPercent, Decimal) * 100D
        ElseIf OriginalSalesOnCreditPercent >= SalesOnCreditPercent.Minimum Then
            SalesOnCreditPercent.Value = SalesOnCreditPercent.Maximum
        ElseIf OriginalSalesOnCreditPercent >= SalesOnCreditPercent.Maximum Then
            SalesOnCreditPercent.Value = SalesOnCreditPercent.Minimum
        End If

        ' prime chart
        If Document.ContentModel.Data.SettingGroups("TableSettings")("CurrencySymbol") IsNot Nothing Then
            Dim ChartCurrencySymbol As String = CStr(DirectCast( _
            Document.ContentModel.Data.SettingGroups("TableSettings")("CurrencySymbol"), Renvetro.Data.NameValueItem).Value)

            ChartDisplay.CurrencySymbol = ChartCurrencySymbol
            ChartDisplay2.CurrencySymbol = ChartCurrencySymbol
            ChartDisplayAdjusted.CurrencySymbol = ChartCurrencySymbol
            ChartDisplayAdjusted2.CurrencySymbol = ChartCurrencySymbol

            Label10.Text = ChartCurrencySymbol
            InventoryPurchase.Left = Label10.Right
        End If
        ' Cleared only after every control has been loaded, so the assignments above neither save
        ' settings nor start the timer.
        Initializing = False
        ShowChart(Document, "Cash", ChartDisplay)
        ShowChart(Document, "Cash2ndYear", ChartDisplay2)
        RefreshAdjustedChart()

    End Sub 'Init

#End Region
#Region " Inventory "

    Private Sub InventoryOnHand_ValueChanged( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles InventoryOnHand.ValueChanged

        ' Saves at once but does not redraw. Stopping and then starting Timer1 restarts its
        ' interval, so a run of spinner clicks causes a single chart refresh.
        If Not Initializing Then
            Dim Settings As Renvetro.Data.ISettingItemCollection
            Dim Setting As Renvetro.Data.SettingItem
            Settings = Document.ContentModel.Data.SettingGroups("PlanSettings")
            Setting = DirectCast(Settings("InventoryOnHand"), Renvetro.Data.NameValueItem)
            With DirectCast(Setting, Renvetro.Data.NameValueItem)
                .Value = CType(InventoryOnHand.Value, Double)
                .Save()
            End With
            Timer1.Stop()
            Timer1.Start()

        End If
    End Sub
    ''' <summary>
    ''' Blocks any key that is not a digit or Backspace by replacing it with a null character. Text
    ''' reaching the box by other means is checked in the Validated handler.
    ''' </summary>
    Private Sub InventoryPurchase_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles InventoryPurchase.KeyPress

        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            ' The pressed key is not a number and is not the backspace key
            e.KeyChar = ControlChars.NullChar
        End If
    End Sub
    Private Sub PaymentDelay_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PaymentDelay.ValueChanged
        If Not Initializing Then
            Dim Settings As Renvetro.Data.ISettingItemCollection
            Dim Setting As Renvetro.Data.SettingItem
            Settings = Document.ContentModel.Data.SettingGroups("PlanSettings")
            Setting = DirectCast(Settings("PaymentDelay"), Renvetro.Data.NameValueItem)
            With DirectCast(Setting, Renvetro.Data.NameValueItem)
                .Value = CType(PaymentDelay.Value, Integer)
                .Save()
            End With
            Timer1.Stop()
            Timer1.Start()

        End If
    End Sub
    Private Sub CollectionDays_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CollectionDays.ValueChanged
        If Not Initializing Then
            Dim Settings As Renvetro.Data.ISettingItemCollection
            Dim Setting As Renvetro.Data.SettingItem
            Settings = Document.ContentModel.Data.SettingGroups("PlanSettings")
            Setting = DirectCast(Settings("CollectionDays"), Renvetro.Data.NameValueItem)
            With DirectCast(Setting, Renvetro.Data.NameValueItem)
                .Value = CType(CollectionDays.Value, Integer)
                .Save()
            End With
            Timer1.Stop()
            Timer1.Start()

        End If
    End Sub
    ''' <summary>
    ''' Converts the displayed percentage back to the stored fraction, so 25 becomes 0.25.
    ''' </summary>
    Private Sub SalesOnCreditPercent_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalesOnCreditPercent.ValueChanged
        If Not Initializing Then
            Dim Settings As Renvetro.Data.ISettingItemCollection
            Dim Setting As Renvetro.Data.SettingItem
            Settings = Document.ContentModel.Data.SettingGroups("PlanSettings")
            Setting = DirectCast(Settings("SalesOnCreditPercent"), Renvetro.Data.NameValueItem)
            ' Setting Percent
            With DirectCast(Setting, Renvetro.Data.NameValueItem)
                .Value = CType(SalesOnCreditPercent.Value, Double) / 100.0R
                .Save()
            End With
            Timer1.Stop()
            Timer1.Start()

        End If
    End Sub

#End Region
#Region " ButtonReset_Click "

    ''' <summary>
    ''' The stored values are restored first. The controls are then reset with Initializing set to
    ''' True, so their ValueChanged handlers do not save again or start the timer, and the adjusted
    ''' charts are redrawn once directly.
    ''' </summary>
    Private Sub ButtonReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonReset.Click
        Dim Settings As Renvetro.Data.ISettingItemCollection
        Dim Setting As Renvetro.Data.SettingItem
        Settings = Document.ContentModel.Data.SettingGroups("PlanSettings")

        Setting = DirectCast(Settings("InventoryOnHand"), Renvetro.Data.NameValueItem)
        With DirectCast(Setting, Renvetro.Data.NameValueItem)
            .Value = OriginalInventoryOnHand
            .Save()
        End With

        Setting = DirectCast(Settings("InventoryPurchase"), Renvetro.Data.NameValueItem)
        With DirectCast(Setting, Renvetro.Data.NameValueItem)
            .Value = OriginalInventoryPurchase
            .Save()
        End With

        Setting = DirectCast(Settings("PaymentDelay"), Renvetro.Data.NameValueItem)
        With DirectCast(Setting, Renvetro.Data.NameValueItem)
            .Value = OriginalPaymentDelay
            .Save()
        End With

        Setting = DirectCast(Settings("CollectionDays"), Renvetro.Data.NameValueItem)
        With DirectCast(Setting, Renvetro.Data.NameValueItem)
            .Value = OriginalCollectionDays
            .Save()
        End With

        Setting = DirectCast(Settings("SalesOnCreditPercent"), Renvetro.Data.NameValueItem)
        ' Setting Percent
        With DirectCast(Setting, Renvetro.Data.NameValueItem)
            .Value = OriginalSalesOnCreditPercent
            .Save()
        End With

        Initializing = True
        InventoryOnHand.Value = CType(OriginalInventoryOnHand, Decimal)
        InventoryPurchase.Text = OriginalInventoryPurchase.ToString

        PaymentDelay.Value = CType(OriginalPaymentDelay, Decimal)
        CollectionDays.Value = CType(OriginalCollectionDays, Decimal)
        ' Scales the fraction to a percentage the same way Init does, so 0.25 shows as 25.
        SalesOnCreditPercent.Value = CType(OriginalSalesOnCreditPercent, Decimal) * 100D
        Initializing = False
        RefreshAdjustedChart()

    End Sub 'ButtonReset_Click

#End Region
#Region " RadioYear_CheckedChanged "

    ''' <summary>
    ''' Both radio buttons share this handler, and it reads both of their states. Year 1 shows the
    ''' first-year original and adjusted charts, and year 2 shows the second-year pair.
    ''' </summary>
    Private Sub RadioYear_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioYear2.CheckedChanged, RadioYear1.CheckedChanged

        If Not Initializing Then
            ' Change visibility of Years 1 & 2
            ChartDisplayAdjusted.Visible = RadioYear1.Checked
            ChartDisplay.Visible = RadioYear1.Checked
            ChartDisplayAdjusted2.Visible = RadioYear2.Checked
            ChartDisplay2.Visible = RadioYear2.Checked
        End If

    End Sub

#End Region
#Region " InventoryPurchase_Validated "

    ''' <summary>
    ''' Runs when focus leaves the purchase box. A value that parses as an Integer is saved and the
    ''' adjusted charts are redrawn at once, without the timer.
    ''' </summary>
    Private Sub InventoryPurchase_Validated( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles InventoryPurchase.Validated

        If Not Initializing Then
            Dim PriceInt As Integer
            ' Digits alone do not guarantee success: a value above Integer.MaxValue, such as
            ' 99999999999, fails to parse and is handled by the Else branch.
            If Integer.TryParse(InventoryPurchase.Text, PriceInt) Then
                Dim Settings As Renvetro.Data.ISettingItemCollection
                Dim Setting As Renvetro.Data.SettingItem
                Settings = Document.ContentModel.Data.SettingGroups("PlanSettings")
                Setting = DirectCast(Settings("InventoryPurchase"), Renvetro.Data.NameValueItem)
                With DirectCast(Setting, Renvetro.Data.NameValueItem)
                    .Value = PriceInt
                    .Save()
                End With
                RefreshAdjustedChart()
            Else
                ' Not a valid number 
                MessageBox.Show("The value you've entered cannot be converted to a valid number. " & _
                                "Please change your input to an integer.", "Minimum Inventory Purchase")
                ' The box is reset to 0 and focus is returned to it. This 0 is not saved until the
                ' box is validated again.
                InventoryPurchase.Text = "0"
                InventoryPurchase.Select()
            End If
        End If

    End Sub

#End Region
#Region " ButtonClose_Click "

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

#End Region
#Region " HelpSystem "

    ''' <summary>
    ''' Must be assigned by the owner before either help link is clicked, because both link handlers
    ''' call it directly.
    ''' </summary>
    Public HelpSystem As Renvetro.Core.HelpSystem.IHelpSystem

#End Region
#Region " LinkLabel1_LinkClicked "

    Private Sub LinkLabel1_LinkClicked( _
        ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
        Handles LinkLabel1.LinkClicked

        HelpSystem.ShowTopic("Cash_Pilot_Tool_Negative", Me)

    End Sub 'LinkLabel1_LinkClicked

#End Region
#Region " LinkLabel2_LinkClicked "

    Private Sub LinkLabel2_LinkClicked( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
        Handles LinkLabel2.LinkClicked

        HelpSystem.ShowTopic("Cash_Pilot_Tool", Me)

    End Sub

#End Region
#Region " Timer1_Tick "

    ''' <summary>
    ''' Stopping the timer first makes each burst of changes produce exactly one refresh of the
    ''' adjusted charts.
    ''' </summary>
    Private Sub Timer1_Tick( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles Timer1.Tick

        Timer1.Stop()
        RefreshAdjustedChart()

    End Sub 'Timer1_Tick

#End Region

End Class

#End Region
