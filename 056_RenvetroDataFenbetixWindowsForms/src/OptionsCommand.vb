Imports Renvetro.Views

''' <summary>
''' Opens the options dialog over one settings group of the document. Execute(args) with a page
''' key (such as "colors") opens on that page. On OK the settings are saved and the content model
''' is told, with the message UpdateMessage, so the editors redraw.
''' </summary>
Public MustInherit Class OptionsCommand
    Implements ICommand

    Public Event AfterExecute As ICommand.AfterExecuteEventHandler Implements ICommand.AfterExecute
    Private _id As String
    Public ContentModel As ContentModel
    Public Settings As ISettingItemCollection

    Protected Sub New(ByVal id As String, ByVal contentModel As ContentModel, ByVal settings As ISettingItemCollection)
        Me.ID = id
        Me.ContentModel = contentModel
        Me.Settings = settings
    End Sub

    Protected MustOverride ReadOnly Property Title() As String
    Protected MustOverride ReadOnly Property UpdateMessage() As String
    ''' <summary>
    ''' Creates the wrapper over Settings and adds the pages that edit it.
    ''' </summary>
    Protected MustOverride Function AddPages(ByVal dialog As OptionsDialog) As DataItem

    Public Sub Execute() Implements ICommand.Execute
        Execute(Nothing)
    End Sub

    Public Sub Execute(ByVal args As Object) Implements ICommand.Execute
        Using dialog As New OptionsDialog(Title)
            Dim wrapper As DataItem = AddPages(dialog)
            If TypeOf args Is String Then dialog.SelectPage(CStr(args))
            If dialog.ShowDialog() = DialogResult.OK Then
                wrapper.Save()
                If ContentModel IsNot Nothing Then
                    ContentModel.OnUpdate(Me, New NotifyObserverEventArgs(UpdateMessage, wrapper))
                End If
            End If
        End Using
        RaiseEvent AfterExecute(Me)
    End Sub

    Public Function Enabled() As Boolean Implements ICommand.Enabled
        Return Settings IsNot Nothing
    End Function

    Public Function Enabled(ByVal args As Object) As Boolean Implements ICommand.Enabled
        Return Enabled()
    End Function

    Public Property ID() As String Implements ICommand.ID
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public Function State() As Boolean Implements ICommand.State
        Return False
    End Function

    Public Function Value() As Object Implements ICommand.Value
        Return Nothing
    End Function
End Class
