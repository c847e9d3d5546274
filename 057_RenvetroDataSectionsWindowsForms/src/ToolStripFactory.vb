' Supplies the tool strips for the sections editor and can reuse a standard strip handed in by the
' caller. The parameterless GetDefaultToolStrips returns a list holding only the standard strip.
' The list-based overload returns only a navigation strip built by CreateNavigationToolStrip.
Imports Renvetro.Data
Imports Renvetro.Editor.Windows.Forms
Imports Renvetro.Views
Imports System.Windows.Forms


Public Class ToolStripFactory
    Inherits ToolStripFactoryBase

    Private _existingToolstripStandard, _existingToolstripFormat, _existingToolstripFormat2 As ToolStrip

    Public Sub New(ByVal existingToolstripStandard As ToolStrip, ByVal existingToolstripFormat As ToolStrip)
        _existingToolstripStandard = existingToolstripStandard
        _existingToolstripFormat = existingToolstripFormat
    End Sub

    ''' <summary>
    ''' With this constructor no strip is supplied, so CreateStandardToolStrip always builds a new
    ''' one.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Overrides Function GetDefaultToolStrips() As System.Collections.Generic.List(Of System.Windows.Forms.ToolStrip)
        Dim result As New List(Of ToolStrip)
        result.Add(CreateStandardToolStrip())
        Return result

    End Function

    Public Overrides Function GetDefaultToolStrips(ByVal list As System.ComponentModel.IBindingList, ByVal navigationCaption As String, ByVal displayMember As String, ByVal valueMember As String) As System.Collections.Generic.List(Of System.Windows.Forms.ToolStrip)
        Dim result As New List(Of ToolStrip)
        result.Add(CreateNavigationToolStrip(list, navigationCaption, displayMember, valueMember))
        Return result

    End Function

    Public Function CreateStandardToolStrip() As ToolStrip
        Dim result As ToolStrip


        ' A new, empty strip named "StandardToolStrip" is made only when none was supplied; a
        ' supplied strip is reused with its items.
        If _existingToolstripStandard Is Nothing Then
            result = New ToolStrip
            result.Name = "StandardToolStrip"

        Else
            result = _existingToolstripStandard

        End If

        ' Each button image treats magenta as transparent; other item types are left unchanged.
        For Each item As ToolStripItem In result.Items
            If TypeOf item Is ToolStripButton Then
                DirectCast(item, ToolStripButton).ImageTransparentColor = Color.Magenta
            End If
        Next

        Return result

    End Function

End Class
