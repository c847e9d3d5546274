''' <summary>
''' Binds a plan item's Title to the title box, so edits there write back to the item. It shows
''' LastModifiedDateTime, or "n/a" when its year is 1, the default DateTime. Old bindings are
''' cleared before each new item, and setting Nothing leaves them unchanged.
''' </summary>
Public Class PlanItemProperties

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    Private _item As PlanItem

    Public Property Item() As PlanItem
        Get
            Return _item
        End Get
        Set(ByVal value As PlanItem)
            _item = value
            If _item IsNot Nothing Then
                uxTitle.DataBindings.Clear()
                uxTitle.DataBindings.Add(New System.Windows.Forms.Binding("Text", _item, "Title"))
            End If
            If _item IsNot Nothing Then
                uxLastModified.DataBindings.Clear()
                If _item.LastModifiedDateTime.Year = 1 Then
                    uxLastModified.Text = "n/a"
                Else
                    uxLastModified.DataBindings.Add(New System.Windows.Forms.Binding("Text", _item, "LastModifiedDateTime"))
                End If
            End If
        End Set
    End Property

End Class
