' Builds a vertical group of radio buttons from ValueList once Init is called, optionally headed
' by an HTML block. Each RadioValue owns a SpecialRadio whose caption is drawn by an HtmlView. A
' click flows from the button through RadioValue.NewValue to Radio.NewValue, which updates the
' shared _Value and raises ValueChanged and PropertyChanged. Init needs ValueList filled and
' _Value already set, because _Value's type is used to convert every item's Value.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

<DefaultProperty("ValueList")> _
Public Class Radio
    Inherits System.Windows.Forms.UserControl
    Implements Xamlish.IHydratable
    Implements System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' Pairs one stored value with its button; clicking the button reports that value upward
    ''' through NewValue.
    ''' </summary>
    <DefaultPropertyAttribute("Text")> _
    Public Class RadioValue

        Public WithEvents RadioButton As New SpecialRadio

        Public Property Text() As String
            Get
                Text = RadioButton.Text
            End Get
            Set(ByVal value As String)
                RadioButton.Text = value
            End Set
        End Property

        Public Event NewValue(ByVal NewValue As Object)

        Private Sub RadioButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton.Click

            RaiseEvent NewValue(Value)

        End Sub

        ''' <summary>
        ''' Read only by Init, which passes it to the button unless this is the last item.
        ''' </summary>
        Public ShowSpacer As Boolean

        Public Value As Object

    End Class
    ''' <summary>
    ''' A radio button whose caption is an HtmlView placed 19 pixels in, clear of the check mark;
    ''' the control's height follows the HTML height.
    ''' </summary>
    Public Class SpecialRadio
        Inherits RadioButton

        Private Spacer As New Spacer
        Public ShowSpacer As Boolean

        Private WithEvents Html As New Renvetro.HtmlContent.HtmlView
        Public Overloads Property Text() As String
            Get
                Text = Html.Html
            End Get
            Set(ByVal value As String)
                ' Bold is added only when the text has no "<b>", so "Yes" becomes "<b>Yes</b>";
                ' the getter returns the stored HTML, tags included.
                If Not value.Contains("<b>") Then
                    Html.Html = "<b>" & value & "</b>"
                Else
                    Html.Html = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' With a spacer, it sits 5 pixels below the HTML and is 10 pixels narrower; for HTML 30
        ''' pixels high, the spacer top is 35 and the control ends at the spacer's bottom.
        ''' </summary>
        Private Sub Reheight()
            Html.Width = Me.Width - Html.Left

            If ShowSpacer = True Then
                Spacer.Visible = True
                Spacer.BringToFront()
                Spacer.Top = Html.Height + 5
                Spacer.Left = Html.Left
                Spacer.Width = Html.Width - 10
                Me.Height = Spacer.Top + Spacer.Height
            Else
                Me.Height = Html.Height
            End If
        End Sub
        Private _width As Integer
        Private Sub Class1_SizeChanged(ByVal sender As Object, _
                                       ByVal e As System.EventArgs) _
            Handles Me.SizeChanged
            ' Only a real width change triggers relayout, so the height that Reheight sets does
            ' not start another round through SizeChanged.
            If Not Me._width = Me.Width Then
                Me._width = Me.Width
                Reheight()
            End If
        End Sub

        Private Sub Html_HeightChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Html.HeightChanged
            Reheight()
        End Sub

        Private Sub Class1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
            Reheight()
        End Sub

        Public Sub New()
            MyBase.New()
            Me.MinimumSize = New Size(20, 20)
            Me.CheckAlign = System.Drawing.ContentAlignment.TopLeft
            Me.TextAlign = System.Drawing.ContentAlignment.TopLeft
            Me.Controls.Add(Me.Html)
            Spacer.Visible = False
            Me.Controls.Add(Spacer)
            Me.Html.Left = 19
            Me.Html.Top = 0
        End Sub

        ''' <summary>
        ''' Caption events are forwarded to the button's own handlers, so clicking the HTML raises
        ''' Click just as clicking the button does.
        ''' </summary>
        Private Sub Label_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Html.Click
            MyBase.OnClick(e)
        End Sub

        Private Sub Label_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Html.GotFocus
            MyBase.OnGotFocus(e)
        End Sub

        Private Sub Label_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Html.LostFocus
            MyBase.OnLostFocus(e)
        End Sub
        Private Sub Label_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Html.MouseEnter
            MyBase.OnMouseEnter(e)
        End Sub

        Private Sub Label_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Html.MouseHover
            MyBase.OnMouseHover(e)
        End Sub

        Private Sub Label_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Html.MouseLeave
            MyBase.OnMouseLeave(e)
        End Sub

    End Class
    Public Class RadioValues
        Inherits List(Of RadioValue)

    End Class

#Region "event NewValue()"
    Public Delegate Sub ValueChangedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ValueChanged As ValueChangedEventHandler
    Private _Value As Object
    ''' <summary>
    ''' The setter checks the first item whose Value equals v and raises no event; Equals also
    ''' compares types, so Integer 1 does not match Decimal 1.
    ''' </summary>
    Public Property Value() As Object
        Get
            Value = _Value
        End Get
        Set(ByVal v As Object)
            _Value = v
            If Me.ValueList IsNot Nothing Then
                For Each radValue As Object In Me.ValueList
                    With CType(radValue, RadioValue)
                        If .Value.Equals(v) Then
                            .RadioButton.Checked = True
                            Return
                        End If
                    End With
                Next
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Must be filled before Init runs.
    ''' </summary>
    Public ValueList As List(Of RadioValue)

    ''' <summary>
    ''' Optional HTML that Init adds as a header above the buttons.
    ''' </summary>
    Public Html As String
    Public Sub Init() Implements Xamlish.IHydratable.Init
        If Not String.IsNullOrEmpty(Me.Html) Then
            Dim ohtml As Renvetro.HtmlContent.HtmlView = New Renvetro.HtmlContent.HtmlView
            ohtml.Html = Me.Html
            Me.Controls.Add(ohtml)
        End If



        ' Counted from 1, so with three items only items 1 and 2 can get a spacer.
        Dim index As Integer = 0
        For Each ofield As RadioValue In Me.ValueList
            index += 1
            With ofield
                ' Items are converted to the type of _Value so the Equals checks here and in
                ' NewValue can match; for example, a string "2" becomes Integer 2 when _Value is
                ' an Integer.
                If TypeOf Me._Value Is Boolean Then
                    .Value = CBool(.Value)
                Else
                    .Value = Convert.ChangeType(.Value, Me._Value.GetType)
                End If

                If .Value.Equals(Me._Value) Then
                    .RadioButton.Checked = True
                End If

                If .ShowSpacer = True AndAlso index < Me.ValueList.Count Then
                    .RadioButton.ShowSpacer = True

                End If

                Me.Controls.Add(.RadioButton)

                AddHandler .NewValue, AddressOf NewValue

            End With
        Next
        ' Each control is brought to front in the order it was added, and docking to Top then
        ' stacks them downward in that same order, so the header comes first.
        For Each oControl As Control In Me.Controls
            oControl.BringToFront()
            oControl.Dock = DockStyle.Top

        Next
    End Sub

    ''' <summary>
    ''' Detaches the handlers that Init attached to every item.
    ''' </summary>
    Private Sub Radio_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If Me.ValueList Is Nothing Then Return
        For Each val As RadioValue In Me.ValueList
            RemoveHandler val.NewValue, AddressOf Me.NewValue
        Next
    End Sub

    ''' <summary>
    ''' Clicking the already selected value does nothing; otherwise ValueChanged fires before
    ''' PropertyChanged.
    ''' </summary>
    Private Sub NewValue(ByVal NewValue As Object)
        If Me._Value.Equals(NewValue) Then Return
        Me._Value = NewValue

        RaiseEvent ValueChanged(Me, EventArgs.Empty)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Value"))


    End Sub
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(Me, e)
    End Sub

    ''' <summary>
    ''' AutoSize lets the control grow to fit the buttons docked in by Init.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.SuspendLayout()
        With Me
            .AutoSize = True
            .Name = "Radio"
            .Size = New System.Drawing.Size(150, 35)
        End With
        Me.ResumeLayout(False)

    End Sub

End Class
