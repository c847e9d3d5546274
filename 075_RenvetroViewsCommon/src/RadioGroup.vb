' Presents a sequence of radio-button pages that share one selected value, showing one page at a
' time and moving between them as a wizard host. SyncValues pushes the group's Value and
' ValueModified into every page. When a click changes a page's value, the page raises
' PropertyChanged, which the group records and raises again as its own. Init must run after the
' pages are in RadioSteps: it syncs the values before building the first page, then hooks the page
' events that Disposed later unhooks. A page may offer an extra guide option, and GoNext advances
' only while that option is chosen.
Imports System.ComponentModel
Imports Renvetro.Xamlish

<DefaultProperty("RadioSteps")> _
Public Class RadioGroup
  Inherits UserControl
  Implements IHydratable
  Implements Renvetro.Wizard.IWizardHost
  Implements INotifyPropertyChanged

  ''' <summary>
  ''' Shared selection value; SyncValues copies it into each page, and a page that reports a click
  ''' replaces it.
  ''' </summary>
  Private _value As Object
  ''' <summary>
  ''' Pushed to the pages with the value; a page pre-checks a matching option only when this is True
  ''' or the page has no guide option.
  ''' </summary>
  Private _valueModified As Boolean

  ''' <summary>
  ''' Holds the pages in display order; entries are cast to RadioStep when enumerated, and Init
  ''' reads index 0, so the list must not be empty.
  ''' </summary>
  Public RadioSteps As New List(Of Object)

  ''' <summary>
  ''' One page: an HTML header above a vertical stack of option buttons built from RadioSettings,
  ''' plus an optional guide option labelled GuideMeText.
  ''' </summary>
  Public Class RadioStep
    Inherits UserControl
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Makes Init build the page only once, so a page revisited through GoBack or GoNext keeps its
    ''' buttons and checked state.
    ''' </summary>
    Private _initialized As Boolean

    Private Stacker As New Stacker

    Private WithEvents HtmlView As New Renvetro.HtmlContent.HtmlView
    ''' <summary>
    ''' True while the guide option is the chosen one; the group's GoNext reads it to decide whether
    ''' to advance.
    ''' </summary>
    Public GuideMe As Boolean
    Public GuideMeText As String
    Public RadioSettings As New List(Of Object)
    Private _value As Object
    Private _valueModified As Boolean

    Public Sub Init()
      If Not _initialized Then
        _initialized = True

        Stacker.Controls.Add(HtmlView)

        Dim AnyChecked As Boolean
        For Each RadioSetting As RadioSetting In RadioSettings
          Dim RadioButton As New RadioButton
          RadioButton.AutoSize = True
          RadioButton.AutoEllipsis = True
          RadioButton.Text = RadioSetting.Text
          ' Options are pre-checked from the page value only when that value was marked modified
          ' or there is no guide option; otherwise the guide option takes the default check.
          If _valueModified OrElse String.IsNullOrEmpty(GuideMeText) Then
            If _value.Equals(RadioSetting.Value) Then
              AnyChecked = True
              RadioButton.Checked = True
            End If
          End If
          RadioClick(RadioButton)
          RadioButton.Dock = DockStyle.Top
          Stacker.Controls.Add(RadioButton)
          RadioSetting.RadioButton = RadioButton
          AddHandler RadioButton.Click, AddressOf RadioClick
        Next RadioSetting

        If Not String.IsNullOrEmpty(GuideMeText) Then
          Dim RadioButton As New RadioButton
          RadioButton.AutoSize = True
          RadioButton.AutoEllipsis = True
          RadioButton.Text = GuideMeText
          ' When no setting matched, the guide option is checked and GuideClick runs, so GuideMe
          ' starts True; for example, with ValueModified False and a guide text set, the page
          ' opens on the guide option.
          If Not AnyChecked Then
            RadioButton.Checked = True
            GuideClick(RadioButton, New EventArgs)
          End If
          RadioButton.Dock = DockStyle.Top
          Stacker.Controls.Add(RadioButton)
          AddHandler RadioButton.Click, AddressOf GuideClick
        End If

        Stacker.Dock = DockStyle.Fill
        Controls.Add(Stacker)
      End If
    End Sub

    ''' <summary>
    ''' Handles clicks on option buttons: records the selection and clears GuideMe, so GoNext will
    ''' not move.
    ''' </summary>
    Private Sub RadioClick(ByVal sender As Object, ByVal e As System.EventArgs)
      RadioClick(DirectCast(sender, RadioButton))
      GuideMe = False
    End Sub

    ''' <summary>
    ''' Handles clicks on the guide option: sets GuideMe True, which lets GoNext move to the
    ''' following page.
    ''' </summary>
    Private Sub GuideClick(ByVal sender As Object, ByVal e As EventArgs)
      RadioClick(DirectCast(sender, RadioButton))
      GuideMe = True
    End Sub

    ''' <summary>
    ''' Acts only on a checked button. It finds the setting that owns the button, stores that
    ''' setting's Value and raises PropertyChanged("Value"), which the group handles in
    ''' RadioStep_PropertyChanged. A button with no owning setting, such as the guide option,
    ''' changes no value.
    ''' </summary>
    Private Sub RadioClick(ByVal CurrentRadio As RadioButton)
      If CurrentRadio.Checked Then
        For Each Control As Control In Controls
          If TypeOf Control Is RadioButton AndAlso DirectCast(Control, RadioButton).Checked AndAlso Control IsNot CurrentRadio Then
            DirectCast(Control, RadioButton).Checked = False
          End If
        Next Control
        For Each RadioSetting As RadioSetting In RadioSettings
          If RadioSetting.RadioButton Is CurrentRadio Then
            Value = RadioSetting.Value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Value"))
            Exit For
          End If
        Next RadioSetting
      End If
    End Sub

    ''' <summary>
    ''' Describes one option: its label, the value it selects and the name of the type that value is
    ''' converted to.
    ''' </summary>
    <DefaultProperty("Text")> _
    Public Class RadioSetting
      Public Text As String
      Public RadioButton As RadioButton
      Private _type As String
      Public Property Type() As String
        Get
          Return _type
        End Get
        Set(ByVal Value As String)
          _type = Value
          Typeset()
        End Set
      End Property
      Private _value As Object
      Public Property Value() As Object
        Get
          Return _value
        End Get
        Set(ByVal value As Object)
          _value = value
          Typeset()
        End Set
      End Property
      ''' <summary>
      ''' Runs after either setter, so a non-Nothing Value is converted to the type whose name Type
      ''' holds. Boolean goes through CBool, so a Value of "1" with Type "System.Boolean" becomes
      ''' True, whereas Convert.ChangeType would reject that string.
      ''' </summary>
      Private Sub Typeset()
        If _value IsNot Nothing Then
          Dim CurrentType As System.Type = System.Type.GetType(Me.Type)
          If CurrentType Is GetType(Boolean) Then
            _value = CBool(_value)
          Else
            _value = Convert.ChangeType(_value, CurrentType)
          End If
        End If
      End Sub

    End Class

    ''' <summary>
    ''' Passes straight through to the header view at the top of the page.
    ''' </summary>
    Public Property Html() As String
      Get
        Return HtmlView.Html
      End Get
      Set(ByVal Value As String)
        HtmlView.Html = Value
      End Set
    End Property


    Public Property Value() As Object
      Get
        Return _value
      End Get
      Set(ByVal Value As Object)
        _value = Value
      End Set
    End Property
    Public Property ValueModified() As Boolean
      Get
        Return _valueModified
      End Get
      Set(ByVal Value As Boolean)
        _valueModified = Value
      End Set
    End Property
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Private Sub RadioStep_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
      For Each Control As Control In Controls
        Control.BackColor = Color.White
      Next
    End Sub

    Private Sub RadioStep_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
      e.Control.BackColor = Me.BackColor
    End Sub

    ''' <summary>
    ''' Shows option labels in the bold form of the current font; GetFont keeps the plain font when
    ''' the bold one cannot be built.
    ''' </summary>
    Private Sub RadioStep_FontChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.FontChanged
      For Each Control As Control In Stacker.Controls
        If TypeOf Control Is RadioButton Then
          Control.Font = GetFont(Font, FontStyle.Bold)
        End If
      Next
    End Sub
  End Class

  Private WithEvents _currentStep As RadioStep

  ''' <summary>
  ''' Records a page's new value in the group and raises it as the group's own Value change; the
  ''' other pages are not re-synced here.
  ''' </summary>
  Private Sub RadioStep_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
    _value = DirectCast(sender, RadioStep).Value
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Value"))
  End Sub
  Private Sub RadioGroup_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    For Each RadioStep As RadioStep In RadioSteps
      RemoveHandler RadioStep.PropertyChanged, AddressOf RadioStep_PropertyChanged
    Next RadioStep
  End Sub

  ''' <summary>
  ''' Setting the value copies it into every page, including pages not yet shown, which read it when
  ''' they are first built.
  ''' </summary>
  Property Value() As Object
    Get
      Return _value
    End Get
    Set(ByVal value As Object)
      _value = value
      SyncValues()
    End Set
  End Property

  Property ValueModified() As Boolean
    Get
      Return _valueModified
    End Get
    Set(ByVal value As Boolean)
      _valueModified = value
      SyncValues()
    End Set
  End Property

  ''' <summary>
  ''' SyncValues runs before the first page is shown because CurrentStep calls that page's Init,
  ''' which reads the page value to pre-check options.
  ''' </summary>
  Public Sub Init() Implements Renvetro.Xamlish.IHydratable.Init
    SyncValues()
    CurrentStep = RadioSteps(0)
    For Each RadioStep As RadioStep In RadioSteps
      AddHandler RadioStep.PropertyChanged, AddressOf RadioStep_PropertyChanged
    Next RadioStep
  End Sub

  Public Sub SyncValues()
    For Each RadioStep As RadioStep In RadioSteps
      RadioStep.Value = _value
      RadioStep.ValueModified = _valueModified
    Next
  End Sub

  ''' <summary>
  ''' Swaps the displayed page: removes the old page from Controls, then docks the new one, builds
  ''' it once and adds it. The setter needs a non-Nothing page.
  ''' </summary>
  Private Property CurrentStep() As RadioStep
    Get
      Return _currentStep
    End Get
    Set(ByVal value As RadioStep)
      If _currentStep IsNot Nothing Then
        Controls.Remove(_currentStep)
      End If
      _currentStep = value
      _currentStep.Dock = DockStyle.Fill
      _currentStep.Init()
      Controls.Add(_currentStep)
    End Set
  End Property

  ''' <summary>
  ''' Falls back to the given font when building the styled font raises ArgumentException.
  ''' </summary>
  Private Shared Function GetFont(ByVal Font As Font, ByVal Style As FontStyle) As Font
    Try
      Return New Font(Font, Style)
    Catch ex As System.ArgumentException
      Return Font
    End Try
  End Function

  Private _navigator As Wizard.IWizardNavigator
  ''' <summary>
  ''' Steps back one page and updates the navigator. From index 2 it shows page 1 with CanGoBack
  ''' True; from index 1 it shows page 0 with CanGoBack False. On the first page it returns False
  ''' without moving.
  ''' </summary>
  Function GoBack() As Boolean Implements Wizard.IWizardHost.GoBack
    Dim Index As Integer = RadioSteps.IndexOf(_currentStep)
    If Index > 0 Then
      CurrentStep = RadioSteps(Index - 1)
      Navigator.CanGoBack = Index > 1
      Navigator.CanGoNext = True
      Return True
    End If
  End Function
  ''' <summary>
  ''' Advances only when a next page exists and the current page's guide option is selected;
  ''' Navigator must be set before a move. With three pages, index 0 moves to page 1 with CanGoNext
  ''' True (2 &lt; 3), and index 1 moves to page 2 with CanGoNext False (3 &lt; 3 fails). Otherwise
  ''' it returns False.
  ''' </summary>
  Function GoNext() As Boolean Implements Wizard.IWizardHost.GoNext
    Dim Index As Integer = RadioSteps.IndexOf(_currentStep)
    If Index + 1 < RadioSteps.Count AndAlso DirectCast(RadioSteps(Index), RadioStep).GuideMe Then
      CurrentStep = RadioSteps(Index + 1)
      Navigator.CanGoBack = True
      Navigator.CanGoNext = Index + 2 < RadioSteps.Count
      Return True
    End If
  End Function

  Property Navigator() As Wizard.IWizardNavigator Implements Wizard.IWizardHost.Navigator
    Get
      Return _navigator
    End Get
    Set(ByVal value As Wizard.IWizardNavigator)
      _navigator = value
    End Set
  End Property

  Event Navigating As NavigateDelegate Implements Wizard.IWizardHost.Navigating
  Event RemoveView As Wizard.IWizardHost.RemoveViewEventHandler Implements Wizard.IWizardHost.RemoveView
  Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

  ''' <summary>
  ''' Copies the new back color to the shown page and to every other page, so a page swapped in
  ''' later already matches.
  ''' </summary>
  Private Sub RadioGroup_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
    For Each Control As Control In Controls
      Control.BackColor = BackColor
    Next Control
    For Each RadioStep As RadioStep In RadioSteps
      RadioStep.BackColor = BackColor
    Next RadioStep
  End Sub

  ''' <summary>
  ''' Gives each newly added child, including each page set through CurrentStep, the group's back
  ''' color.
  ''' </summary>
  Private Sub RadioGroup_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
    e.Control.BackColor = BackColor
  End Sub

  Public Sub Predispose() Implements Renvetro.Wizard.IWizardHost.Predispose
  End Sub
End Class
