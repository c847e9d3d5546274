' Covers the base formula bar's first child control with a bordered label that mirrors that
' control's text and keeps its size, so the child stays hidden yet still drives what is shown.
Imports System.Windows.Forms
Imports SpreadsheetGear.Windows.Forms

Public Class RENVETROFormulaBar
   Inherits SpreadsheetGear.Windows.Forms.FormulaBar
   Private WithEvents _ssGearComboBox As Control
   Private _valtaVelLabel As Label

   ' Insert a label into the formula bar
   Public Sub New()
      MyBase.New
      _valtaVelLabel = New Label

      _valtaVelLabel.BorderStyle = BorderStyle.Fixed3D
      ' The label takes the second child's font so its text matches the rest of the bar; this and
      ' the lines below assume the base bar already has at least two child controls.
      _valtaVelLabel.Font = Me.Controls(1).Font
      _ssGearComboBox = Me.Controls(0)
      Me.Controls(0).Hide()
      _valtaVelLabel.Location = New System.Drawing.Point(3, 3)
      _valtaVelLabel.Size = Me.Controls(0).Size
      Me.Controls.Add(_valtaVelLabel)
   End Sub

   Private Sub _ssGearComboBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ssGearComboBox.TextChanged
      _valtaVelLabel.Text = _ssGearComboBox.Text
   End Sub

   Public Overrides Property ContextMenuStrip() As System.Windows.Forms.ContextMenuStrip
      Get
         Return MyBase.ContextMenuStrip
      End Get
      Set(ByVal value As System.Windows.Forms.ContextMenuStrip)
         MyBase.ContextMenuStrip = value
      End Set
   End Property

   Private Sub RENVETROFormulaBar_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
      _valtaVelLabel.Size = Me.Controls(0).Size
   End Sub
End Class
