' Lists the function names the caller supplies and reports the one the user picks. OK and Cancel
' set the matching DialogResult and close the dialog, so the caller reads FunctionName only after
' ShowDialog returns OK.
Imports System.Windows.Forms

Partial Public Class InsertFunctionDialog

   Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
      Me.DialogResult = System.Windows.Forms.DialogResult.OK
      Me.Close()
   End Sub

   Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
      Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.Close()
   End Sub

   ' Functions that are valid at the current cursor location.
   Public Property FunctionNames() As List(Of String)
      Get
         ' Hands back the bound list only when it really is a List(Of String); any other data
         ' source, or none, yields Nothing.
         If (ListBox1.DataSource IsNot Nothing) AndAlso (TypeOf (ListBox1.DataSource) Is List(Of String)) Then
            Return ListBox1.DataSource
         Else
            Return Nothing
         End If
      End Get
      Set(ByVal value As List(Of String))
         ListBox1.DataSource = value
      End Set
   End Property

   ' The selected function name.
   Public ReadOnly Property FunctionName() As String
      Get
         If ListBox1.SelectedItem IsNot Nothing Then
            Return ListBox1.SelectedItem.ToString()
         Else
            Return Nothing
         End If
      End Get
   End Property

End Class
