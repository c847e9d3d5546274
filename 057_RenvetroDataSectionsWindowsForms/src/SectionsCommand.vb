' Opens a modal SectionDialog for one section of a content model. The constructor fetches the
' model's sections once. The parameterless Execute chooses which section to show and passes it to
' Execute(args), which builds, shows and disposes the dialog. The command is always enabled and
' reports no state or value.
Imports Renvetro.Data
Imports Renvetro.Fact
Imports System.Windows.Forms


Public Class SectionsCommand
    Implements Renvetro.Views.ICommand

    Public Event AfterExecute As Renvetro.Views.ICommand.AfterExecuteEventHandler Implements Renvetro.Views.ICommand.AfterExecute

    Private _id As String

    'Views specific
    Public Property Contentmodel() As ContentModel
        Get
            Return _contentmodel
        End Get
        Set(ByVal value As ContentModel)
            _contentmodel = value
        End Set
    End Property
    Private _contentmodel As ContentModel

    Public Property Sections() As IDataItemCollection
        Get
            Return _sections
        End Get
        Set(ByVal value As IDataItemCollection)
            _sections = value
        End Set
    End Property
    Private _sections As IDataItemCollection

    Public Sub New(ByVal contentModel As ContentModel)
        Me.New("sections", contentModel)

    End Sub

    Public Sub New(ByVal id As String, ByVal contentModel As ContentModel)
        Me.ID = id
        Me.Contentmodel = contentModel
        ' Sections is fetched once here as one collection joining the "Sections" and "TOCSections"
        ' data groups, and both Execute overloads use it.
        Me.Sections = contentModel.Data.DataGroups(New Renvetro.Data.DataGroupsUnion(New Renvetro.Data.DataGroupEnum() {New Renvetro.Data.DataGroupEnum("Sections"), New Renvetro.Data.DataGroupEnum("TOCSections")}, "SectionsUnion", "A union of all sections"))

    End Sub

    Public Function Enabled() As Boolean Implements Renvetro.Views.ICommand.Enabled
        Return True
    End Function

    Public Function Enabled(ByVal args As Object) As Boolean Implements Renvetro.Views.ICommand.Enabled

        Return True

    End Function

    ''' <summary>
    ''' Chooses the section in priority order: the public Item field if set, then the section keyed
    ''' "PlanBody", then "MainBody", and otherwise the first section.
    ''' </summary>
    Public Shadows Sub Execute() Implements Renvetro.Views.ICommand.Execute
        If Item IsNot Nothing Then
            Execute(Item)

        ElseIf CType(Me.Sections, IFactCollection).Contains("PlanBody") Then
            Execute(Me.Sections.Item("PlanBody"))

        ElseIf CType(Me.Sections, IFactCollection).Contains("MainBody") Then
            Execute(Me.Sections.Item("MainBody"))

        Else

            Execute(Me.Sections.Item(0))

        End If

    End Sub

    ''' <summary>
    ''' A String argument becomes the dialog's context, and the first section is shown; an argument
    ''' that is still not a SectionItem, including Nothing, does nothing.
    ''' </summary>
    Public Shadows Sub Execute(ByVal args As Object) Implements Renvetro.Views.ICommand.Execute
        Dim context As String = Nothing
        If TypeOf args Is String Then
            context = CType(args, String)
            args = Me.Sections.Item(0) 'change this to the default section
        End If


        If (args IsNot Nothing) AndAlso (TypeOf args Is SectionItem) Then
            Dim sectionDialogView As New SectionDialog

            sectionDialogView.ContentModel = Contentmodel
            sectionDialogView.Sections = Me.Sections
            ' Navigation is initialized after ContentModel and Sections are assigned and before
            ' Item is set.
            sectionDialogView.InitializeToolstripNavigation()
            sectionDialogView.Item = CType(args, SectionItem)

            If context IsNot Nothing Then sectionDialogView.Context = context
            ' ShowDialog blocks until the user closes the dialog, and a modal form is not disposed
            ' on close, so it is disposed here.
            sectionDialogView.ShowDialog()
            sectionDialogView.Dispose()

        End If

    End Sub

    Public Property ID() As String Implements Renvetro.Views.ICommand.ID
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    ''' <summary>
    ''' The command carries no toggle state, so State is always False and Value always Nothing.
    ''' </summary>
    Public Function State() As Boolean Implements Renvetro.Views.ICommand.State
        Return False
    End Function

    Public Function Value() As Object Implements Renvetro.Views.ICommand.Value
        Return Nothing
    End Function

    ''' <summary>
    ''' Read by the parameterless Execute, where it takes precedence over the keyed lookups.
    ''' </summary>
    Public Item As Renvetro.Data.Sections.SectionItem

End Class
