' Editor controller that passes its data item on to the view when that view is a SectionEditor,
' and otherwise keeps only the base behaviour.
Namespace Renvetro.Core.Editor.Sections
<CLSCompliant(False)> _
Public Class SectionEditorController
    Inherits EditorController
    Private WithEvents _sectionEditor As Renvetro.Data.Sections.Windows.Forms.SectionEditor

    Sub New()
        MyBase.New()
    End Sub

    Sub New(ByVal view As Renvetro.Editor.IEditorView)
        MyBase.New(view)
        If TypeOf view Is Renvetro.Data.Sections.Windows.Forms.SectionEditor Then
            Me._sectionEditor = view
        End If
    End Sub

    Public Overrides Property Item() As Data.IDataItem

        Get
            Return MyBase.Item
        End Get

        Set(ByVal value As Data.IDataItem)
            ' The base item is set first, then passed on to the section editor when the view is one.
            MyBase.Item = value
            If TypeOf Me.EditorView Is Renvetro.Data.Sections.Windows.Forms.SectionEditor Then
                Me.SectionEditor.Item = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Converts EditorView on every read instead of using _sectionEditor, so it follows the current
    ''' view; the implicit conversion fails when the view is not a SectionEditor.
    ''' </summary>
    Public ReadOnly Property SectionEditor() As Renvetro.Data.Sections.Windows.Forms.SectionEditor
        Get
            Return EditorView
        End Get
    End Property

End Class
End Namespace
