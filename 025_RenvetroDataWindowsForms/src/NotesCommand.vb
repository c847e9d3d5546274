' Opens a modal notes dialog for a plan item and saves the edits once the user confirms.
' Execute(args) picks the target item, then Execute() creates notes if missing, builds the dialog
' with a context menu, and on OK copies the editor's changes into the notes, raises Save so a
' handler can cancel, and then calls the item's save.
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class NotesCommand
    Implements Renvetro.Views.ICommand

    Public Item As PlanItem

    ''' <summary>
    ''' Raised after OK and before the item is saved; setting Cancel skips the save, but the
    ''' editor's changes have already been applied to the notes object.
    ''' </summary>
    Public Event Save(ByVal sender As Object, ByVal e As CancelEventArgs)
    Private _id As String

    Public Sub New(ByVal commandId As String)
        ID = commandId
    End Sub

    Public Function Enabled() As Boolean Implements Views.ICommand.Enabled
        Return True
    End Function

    Public Sub Execute() Implements Views.ICommand.Execute
        If Not Item Is Nothing Then
            If Item.Notes Is Nothing Then
                Item.Notes = New TextImagesEmbedded
            End If

            Dim notesdlg As NotesDialog = CreateNotesDialog()
            Dim result As DialogResult = notesdlg.ShowDialog
            If result = DialogResult.OK Then
                ' Editor changes reach the notes object only here, so a cancelled dialog leaves
                ' the notes untouched.
                notesdlg.NotesEditor1.ApplyEditorChangesToNotesObject()
                Dim e As CancelEventArgs = New CancelEventArgs
                RaiseEvent Save(Me, e)
                If Not e.Cancel Then
                    Item.save()
                End If

            End If

        End If



    End Sub
    Private Function CreateNotesDialog() As NotesDialog
        Dim notesdlg As NotesDialog = New NotesDialog
        notesdlg.Notes = Item.Notes
        Dim f As ValnoLix.Windows.Forms.ContextMenuFactory = New ValnoLix.Windows.Forms.ContextMenuFactory
        ' Only the first menu in the factory's default list is attached.
        notesdlg.NotesEditor1.ContextMenuStrip = f.GetDefaultContextMenus()(0)
        f = Nothing

        Return notesdlg

    End Function


    Public Sub Execute(ByVal args As Object) Implements Views.ICommand.Execute
        If (TypeOf args Is PlanItem) Then
            ' Any other argument, including Nothing, keeps the item set earlier.
            Item = DirectCast(args, PlanItem)
        End If
        Execute()
    End Sub

    Public Property ID() As String Implements Views.ICommand.ID
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public Function State() As Boolean Implements Views.ICommand.state
        Return False
    End Function

    Public Function Value() As Object Implements Views.ICommand.value
        Return Nothing
    End Function

    Public Function Enabled(ByVal args As Object) As Boolean Implements Views.ICommand.Enabled
        Return Enabled()
    End Function

    Public Event AfterExecute As Views.ICommand.AfterExecuteEventHandler Implements Views.ICommand.AfterExecute
End Class
