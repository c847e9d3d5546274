' A captioned text editor control: Caption is the label's text and Value is the edit box's text.
' Save stores nothing itself; it announces a change to "Value" through PropertyChanged so a bound
' listener can read the current text. A font change makes the caption bold, and a caption resize
' keeps the edit box three pixels to its right.
Imports Renvetro.Events
Public Class TextBox
    Implements System.ComponentModel.INotifyPropertyChanged, Renvetro.Views.IEditableView

#Region "Properties"

   Public Property Caption() As String
      Get
         Return LabelCaption.Text
      End Get
      Set(ByVal Value As String)
         LabelCaption.Text = Value
      End Set
   End Property

   Public Property Value() As String
      Get
         Return TextBoxValue.Text
      End Get
      Set(ByVal Value As String)
         TextBoxValue.Text = Value
      End Set
   End Property

   Public Event PropertyChanged(ByVal sender As Object, _
      ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

   Public Sub Save() Implements Renvetro.Views.IEditableView.Save
      ' Only the property name "Value" is sent, not the text, so handlers read the Value property
      ' to get it.
      RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Value"))
   End Sub

   Public Event Navigate(ByVal Sender As Object, ByVal Args As NavigationEventArgs) Implements INavigator.Navigate

   Public Sub NavigationHandler(ByVal Sender As Object, ByVal EventArgs As NavigationEventArgs) Implements INavigationObserver.NavigationHandler

   End Sub

   Public Property Commands() As CommandCollection Implements IView.Commands
      Get
         Return _commands
      End Get
      Set(ByVal Value As CommandCollection)
         _commands = Value
      End Set
   End Property
   ''' <summary>
   ''' Starts as an empty collection, so Commands is not Nothing unless a caller sets it to Nothing.
   ''' </summary>
   Private _commands As CommandCollection = New CommandCollection

#End Region

#Region "Construction and disposal"

   Public Sub New()
      InitializeComponent()
      ' Add any initialization after the InitializeComponent() call.

   End Sub

   Private Sub TextBox_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

   End Sub

#End Region

#Region "Styling and theming"

   Private Sub TextBox_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
      LabelCaption.Font = GetFont(Me.Font, FontStyle.Bold)
   End Sub

   Private Shared Function GetFont(ByVal Font As Font, ByVal Style As FontStyle) As Font
      Try
         ' If the font family has no face in the requested style, this constructor throws
         ' ArgumentException and the plain control font is used instead.
         Return New Font(Font, Style)
      Catch ex As ArgumentException
         Return Font
      End Try
   End Function

#End Region

#Region "Layout"

   Private Sub LabelCaption_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelCaption.SizeChanged
      ' Example: a caption whose right edge is at 80 puts the edit box's left at 83; the check
      ' skips the move when the two already line up.
      If LabelCaption.Right + 3 <> TextBoxValue.Left Then
         TextBoxValue.Left = LabelCaption.Right + 3
      End If
   End Sub

#End Region

End Class
