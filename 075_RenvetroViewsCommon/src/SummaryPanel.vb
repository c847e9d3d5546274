' Hosts a wizard summary control beside a title, a picture, HTML instructions and a group box.
' Wizard settings, navigation calls and Predispose pass straight through to SuperSummary, and its
' Navigate, Navigating and RemoveView events are re-raised from the panel. After each navigation,
' the panel measures the lowest field of the current view and animates its own vertical scroll
' until that field is visible. Layout handlers keep the split container as tall as the lower of
' the instructions and the group box. RecalcAutoScroll then sets the scroll extent from the lowest
' visible child and re-hooks that child's size and location events.
Imports Renvetro.Wizard, Renvetro.Wizard.Controls

Public Class SummaryPanel
    Implements INavigator, IWizardHost

    ''' <summary>
    ''' Hidden from designer serialization and the property grid, so the wizard is set only from
    ''' code and is always read back from SuperSummary.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Property Wizard() As IWizardSteps
        Get
            Return SuperSummary.Wizard
        End Get
        Set(ByVal Value As IWizardSteps)
            SuperSummary.Wizard = Value
        End Set
    End Property

    Public Property StepHeading() As String
        Get
            Return SuperSummary.StepHeading
        End Get
        Set(ByVal Value As String)
            SuperSummary.StepHeading = Value
        End Set
    End Property

    ''' <summary>
    ''' Title, Instructions, Image and ListTitle are plain pass-throughs to the label text, the HTML
    ''' view, the picture box and the group box caption.
    ''' </summary>
    Public Property Title() As String
        Get
            Return Label1.Text
        End Get
        Set(ByVal Value As String)
            Label1.Text = Value
        End Set
    End Property
    Public Property Instructions() As String
        Get
            Return HtmlView1.Html
        End Get
        Set(ByVal Value As String)
            HtmlView1.Html = Value
        End Set
    End Property
    Public Property Image() As Image
        Get
            Return PictureBox1.Image
        End Get
        Set(ByVal Value As Image)
            PictureBox1.Image = Value
        End Set
    End Property
    Public Property ListTitle() As String
        Get
            Return GroupBox1.Text
        End Get
        Set(ByVal Value As String)
            GroupBox1.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' GoBack and GoNext return whatever Boolean SuperSummary returns, unchanged.
    ''' </summary>
    Public Function GoBack() As Boolean Implements IWizardHost.GoBack
        Return SuperSummary.GoBack()
    End Function

    Public Function GoNext() As Boolean Implements IWizardHost.GoNext
        Return SuperSummary.GoNext()

    End Function

    Public Property Navigator() As IWizardNavigator Implements IWizardHost.Navigator
        Get
            Return SuperSummary.Navigator
        End Get
        Set(ByVal value As IWizardNavigator)
            SuperSummary.Navigator = value
        End Set
    End Property

    'In Summary panel - Scroll to View
    ' Called after navigating onto a control. Also handles returning from editing a value.
    Private Sub SuperSummary_Navigated(ByVal Sender As Object, ByVal EventArgs As NavigationEventArgs) Handles SuperSummary.Navigated
        ' Any exception during measuring or scrolling lands in the empty Catch, including the
        ' ApplicationException below, and the scroll position stays wherever it stopped.
        Try
            ' The view is selected after entering the list - we only want to scroll the current view.
            With SuperSummary.WizardController

                ' Get the absolute location of the lowest control.
                ' This is tough, using a loop that goes up the control's ancestors until it hits Me.
                ' Un luncky for the actual layout of the app.
                Dim View As Control = .WizardView
                Dim Control As Control = View
                Dim ctrShift As Integer = 0
                Dim ctrLocation As Integer = Me.VerticalScroll.Value
                ' ctrShift is the lowest Bottom among the children of the view's first child,
                ' relative to the view. It stays 0 when either level has no controls.
                If View.Controls.Count > 0 Then
                    If View.Controls(0).Controls.Count > 0 Then
                        ' Only the first child of the view is scanned, and only one level deep, so
                        ' later children or deeper nesting do not affect how far the panel
                        ' scrolls.
                        For Each FieldControl As Control In View.Controls(0).Controls
                            If FieldControl.Bottom > ctrShift Then
                                ctrShift = FieldControl.Bottom
                            End If
                        Next
                        ctrShift = ctrShift + View.Controls(0).Top
                    End If
                End If
                ' Adds the Top of the view and of each ancestor below this panel. ctrLocation
                ' starts at the scroll value, so the sum is in scrolled-content coordinates.
                While Control IsNot Me
                    ctrLocation = ctrLocation + Control.Top
                    Control = Control.Parent
                    If Control Is Nothing Then
                        Throw New ApplicationException("Control is not a child of Me")
                    End If
                End While
                ' Scrolls only when the field bottom lies below the visible bottom; a view that
                ' already fits leaves the scroll untouched and does not take focus.
                If Me.ClientSize.Height + Me.VerticalScroll.Value < ctrLocation + ctrShift Then

                    Dim LongMS As Integer
                    ' Worked example: a field bottom of 900, a client height of 400 and a scroll
                    ' of 300 give a visible bottom of 700, so DestShift is 200, the animation
                    ' lasts 400 ms and the scroll ends at 500.
                    Dim DestShift As Integer = (ctrLocation + ctrShift) - (Me.ClientSize.Height + Me.VerticalScroll.Value)
                    Dim DestValue As Integer = Me.VerticalScroll.Value
                    LongMS = DestShift * 2 'two milliseconds per pixel

                    Dim StartTime As Date = Date.Now
                    ' Duration equals LongMS milliseconds and serves as the divisor that turns
                    ' elapsed time into a 0-to-1 fraction of DestShift.
                    Dim Duration As TimeSpan = StartTime.AddMilliseconds(LongMS).Subtract(StartTime)

                    ' Busy loop on the UI thread: at 200 ms in the example above, the value is 300
                    ' + 0.5 × 200 = 400, and Refresh repaints each step because no messages are
                    ' pumped.
                    While Date.Now.Subtract(StartTime).TotalMilliseconds < LongMS
                        Me.VerticalScroll.Value = Convert.ToInt32((Date.Now.Subtract(StartTime).TotalMilliseconds / Duration.TotalMilliseconds) * DestShift) + DestValue
                        Me.Refresh()
                    End While
                    ' Sets the exact end value, because the loop exits on elapsed time and its
                    ' last step can stop short of DestShift.
                    Me.VerticalScroll.Value = DestShift + DestValue
                    Me.Refresh() 'force screen to update
                    View.Focus()
                End If
            End With
        Catch ex As Exception
        End Try

    End Sub



    Private Sub SuperSummary_Navigate(ByVal Sender As Object, ByVal EventArgs As NavigationEventArgs) Handles SuperSummary.Navigate
        ' Navigate is re-raised with this panel as sender, whereas Navigating below keeps
        ' SuperSummary's original sender.
        RaiseEvent Navigate(Me, EventArgs)
    End Sub

    Private Sub SuperSummary_Navigating(ByVal Sender As Object, ByVal EventArgs As NavigationEventArgs) Handles SuperSummary.Navigating
        RaiseEvent Navigating(Sender, EventArgs)
    End Sub

    Private Sub SummaryPanel_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        SuperSummary.Font = Font
        ' Runs after SuperSummary has taken the new font, so the outline's sizing uses it.
        SuperSummary.WizardOutline.ForcePreferredSize()
        ' The caption and title are drawn 6 points larger than the panel font, in regular style;
        ' for example, 8.25 becomes 14.25.
        GroupBox1.Font = GetFont(Font, 6)
        Label1.Font = GetFont(Font, 6)
    End Sub

    Private Shared Function GetFont(ByVal Font As Font, ByVal SizeOffset As Integer, Optional ByVal Style As FontStyle = FontStyle.Regular) As Font
        ' Attempt 
        Try
            ' New Font throws ArgumentException when the family lacks the requested style, and the
            ' Catch retries at the same enlarged size with the source font's own style.
            Return New Font(Font.FontFamily, Font.Size + SizeOffset, Style)
        Catch ex As System.ArgumentException
            ' On failure, return existing style.
            Return New Font(Font.FontFamily, Font.Size + SizeOffset, Font.Style)
        End Try
    End Function

    Private Sub SuperSummary_RemoveView(ByVal sender As Object, ByVal View As Object) Handles SuperSummary.RemoveView
        RaiseEvent RemoveView(sender, View)
    End Sub

    Public Sub Predispose() Implements IWizardHost.Predispose
        SuperSummary.Predispose()

    End Sub

    Private Sub SuperSummary_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles SuperSummary.Resize
        ' Makes the group box tall enough to enclose SuperSummary, with a bottom margin equal to
        ' its left margin; for example, Left 8 and Bottom 300 give a height of 308. The resulting
        ' SizeChanged then runs ResizeSplitter.
        GroupBox1.Height = SuperSummary.Bottom + SuperSummary.Left

    End Sub

    Public Event Navigating(ByVal Sender As Object, ByVal EventArgs As NavigationEventArgs) Implements IWizardHost.Navigating
    Public Event Navigate(ByVal Sender As Object, ByVal EventArgs As NavigationEventArgs) Implements INavigator.Navigate
    Public Event RemoveView(ByVal sender As Object, ByVal View As Object) Implements IWizardHost.RemoveView

    ''' <summary>
    ''' Minimum width of the split container's second panel.
    ''' </summary>
    Public Property PanelMinWidth() As Integer
        Get
            Return SplitContainer1.Panel2MinSize
        End Get
        Set(ByVal value As Integer)
            SplitContainer1.Panel2MinSize = value
        End Set
    End Property

    Private Sub HtmlView1_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HtmlView1.LocationChanged
        ResizeSplitter()

    End Sub

    Private Sub HtmlView1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HtmlView1.SizeChanged
        ResizeSplitter()
    End Sub

    Private Sub GroupBox1_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupBox1.LocationChanged
        ResizeSplitter()
    End Sub

    Private Sub GroupBox1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupBox1.SizeChanged
        ResizeSplitter()
    End Sub

    Private Sub ResizeSplitter()
        ' The splitter height follows whichever of the HTML view and the group box reaches lower,
        ' so neither is clipped; the scroll extent is then recomputed from the new bottom.
        SplitContainer1.MinimumSize = New Size(0, Math.Max(HtmlView1.Bottom, GroupBox1.Bottom))
        SplitContainer1.Size = New Size(0, Math.Max(HtmlView1.Bottom, GroupBox1.Bottom))
        RecalcAutoScroll(Me, New EventArgs)

    End Sub


    Private Sub SummaryPanel_ClientSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ClientSizeChanged
        ResizeSplitter()
        ' Zeroes the scroll height so the old extent does not hold the content size during layout.
        ' Handlers are detached around PerformLayout so the moves it causes do not call
        ' RecalcAutoScroll partway through, and one final recalculation follows.
        AutoScrollMinSize = New Size(AutoScrollMinSize.Width, 0)
        Control_RemoveHandlers()
        Me.PerformLayout()
        Control_AddHandlers()
        RecalcAutoScroll(Me, New EventArgs)


    End Sub

    Private TopControl As Control
    ''' <summary>
    ''' BottomControl is the lowest visible child found by the last RecalcAutoScroll, and its moves
    ''' and resizes run that method again.
    ''' </summary>
    Private BottomControl As Control
    Private Sub RecalcAutoScroll(ByVal sender As Object, ByVal e As System.EventArgs)
        ' topValue starts at 0 and only decreases, so a child above the client area adds to the
        ' height: a lowest bottom of 450 plus a child at Top -30 gives 480. With no visible
        ' children, the height becomes 0.
        Dim topValue As Integer = 0
        Dim bottomValue As Integer = 0

        For Each ctrl As Control In Controls
            If ctrl.Visible Then
                topValue = Math.Min(topValue, ctrl.Top)

                If ctrl.Bottom > bottomValue Then
                    bottomValue = ctrl.Bottom
                    ' Each time the loop finds a new lowest control, the handlers move to it,
                    ' detached before the swap and reattached after, so only the final lowest
                    ' control stays hooked, with one subscription.
                    If ctrl IsNot BottomControl Then
                        Control_RemoveHandlers()
                        BottomControl = ctrl
                        Control_AddHandlers()
                    End If
                End If
            End If
        Next
        Dim newHeight As Integer = bottomValue - topValue
        ' Assigning only on change avoids setting AutoScrollMinSize again when the extent is
        ' unchanged.
        If AutoScrollMinSize.Height <> newHeight Then
            AutoScrollMinSize = New Size(AutoScrollMinSize.Width, newHeight)
        End If
    End Sub
    ''' <summary>
    ''' RemoveHandler and AddHandler are always called as a pair around a BottomControl change or a
    ''' layout pass; calling AddHandler twice without a removal between would attach
    ''' RecalcAutoScroll twice.
    ''' </summary>
    Private Sub Control_RemoveHandlers()
        If BottomControl IsNot Nothing Then
            RemoveHandler BottomControl.LocationChanged, AddressOf RecalcAutoScroll
            RemoveHandler BottomControl.SizeChanged, AddressOf RecalcAutoScroll
        End If
        If TopControl IsNot Nothing Then
            RemoveHandler TopControl.LocationChanged, AddressOf RecalcAutoScroll
            RemoveHandler TopControl.SizeChanged, AddressOf RecalcAutoScroll
        End If
    End Sub
    Private Sub Control_AddHandlers()
        If BottomControl IsNot Nothing Then
            AddHandler BottomControl.LocationChanged, AddressOf RecalcAutoScroll
            AddHandler BottomControl.SizeChanged, AddressOf RecalcAutoScroll
        End If
        If TopControl IsNot Nothing Then
            AddHandler TopControl.LocationChanged, AddressOf RecalcAutoScroll
            AddHandler TopControl.SizeChanged, AddressOf RecalcAutoScroll
        End If
    End Sub

End Class
