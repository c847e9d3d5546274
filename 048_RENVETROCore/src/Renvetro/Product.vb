' Defines the contracts a product implements and the data it hands out. IProduct gathers a
' product's properties, resources, menus, toolbars and templates, along with service objects such
' as startup, upgrade, printing, import and export. IStartup holds the result in StartupChoice
' together with a chosen template or existing document, and declares a cancelable OpenSample
' event. Menu items form a tree: tool items carry a nested MenubarList, custom items an action,
' and feature items a feature. MRUList keeps one copy of each item with the newest at the end, and
' can turn that order into a stack with the newest on top.
Imports System.Drawing
Imports Renvetro.Events
Imports Renvetro.Collections.Extensions
Imports Renvetro.Core.Feature

Namespace Renvetro

    Namespace Core

        'Represents the top level user interface of an application
        Public Interface IProduct
            Inherits Document.IDocumentHelper

            ReadOnly Property Properties() As Properties

            Function GetView(ByVal Urn As String) As Object

            Function GetTaskWizardItems() As Renvetro.Wizard.IWizardSteps

            Function ResourceExists(ByVal RelativeUrl As String) As Boolean
            Function GetResourceURL(ByVal RelativeUrl As String) As String

            ReadOnly Property Icon() As Icon
            ReadOnly Property HelpSystem() As HelpSystem.IHelpSystem

            ReadOnly Property Templates() As Templates
            ReadOnly Property Cultures() As Cultures

            ReadOnly Property ToolbarList() As ToolbarList
            ReadOnly Property MainMenu() As MenubarList
            ReadOnly Property LicenseAgreement() As String
            Property SerialNumber() As ISerialNumber

            ReadOnly Property Version() As String
            ReadOnly Property AppResources() As AppResources.IAppResources
            ReadOnly Property Activator() As Activation.IActivator
            ReadOnly Property Reporter() As Reports.IReporter
            ReadOnly Property Registration() As Registration.IRegistration
            ReadOnly Property Importer() As Import.IImporter
            ReadOnly Property Exporter() As Export.IExporter
            ReadOnly Property TemplateCreator() As TemplateCreator.ITemplateCreator
            ReadOnly Property Upgrader() As IUpgrader
            ReadOnly Property SecurePlan() As SecurePlan.ISecurePlan
            ReadOnly Property SampleBrowser() As SampleBrowser.ISampleBrowser
            ReadOnly Property Review() As Review.IReviewer
            ReadOnly Property DocumentSetup() As DocumentSetup.IDocumentSetup
            ReadOnly Property Startup() As IStartup

            ReadOnly Property Printer() As Print.IPrinter
            ReadOnly Property CommandFactories() As CommandFactories
            Function GetDefaultRelationships(ByVal ContentModel As Data.ContentModel) As Data.IRelationNodeCollection
            Function GetContextText(ByVal ContextId As String) As String

            ReadOnly Property ProductSettings() As Fact.IGetFact
            ReadOnly Property VirtualFacts() As Fact.IGetFact

        End Interface

        Public Interface IStartup
            Function Go(ByVal Parent As Object) As Boolean

            Event OpenSample(ByVal sender As Object, ByVal e As OpenSampleEventArgs)

            Property StartupChoice() As EnumStartupChoice
            Property ChosenTemplate() As Template
            Property ExistingDocument() As String
            Property Templates() As IList(Of Template)
            Property Mru() As FileMRUList
            Property Filter() As String
            Property DefaultExtension() As String
            Property Image() As Image
            Property HelpResources() As HelpResources
            Property Text_New() As String
            Property Text_Existing() As String
        End Interface

        Public Interface IUpgrader
            Function Go(ByVal SerialHelper As ISerialNumber) As Boolean
        End Interface

        Public Interface IProgress
            Event Cancel(ByVal sender As Object, ByVal e As EventArgs)

            Sub Start()
            Sub Finish()
            Sub StartProgress(ByVal StartValue As Integer, ByVal EndValue As Integer)

            Property Maximum() As Integer
            Property Minimum() As Integer
            Property Value() As Integer
            Property Description() As String
            Property Title() As String
            Property AllowCancel() As Boolean

            ReadOnly Property InProgress() As Boolean

        End Interface

        Public Interface ISerialNumber

            Function SerialNumberExists() As Boolean

            ReadOnly Property SerialNumber() As String


            ReadOnly Property FormattedSerialNumber() As String

            ''' <summary>
            ''' Its signature matches CancelEventHandler, so it can be attached directly to an event
            ''' of that type.
            ''' </summary>
            Sub OnAcquireSerialNumber(ByVal sender As Object, ByVal e As ComponentModel.CancelEventArgs)
            ReadOnly Property ProductCode() As String
            Function IsSerialNumberValid(ByVal SerialNumber As String) As Boolean
            Sub SaveSerialNumber(ByVal SerialNumber As String)

        End Interface

        Public Interface ICommandFactory 'Command in a strategy pattern
            '   Add a specific command to a set of commands
            Function CreateCommands(ByVal Commands As Views.CommandCollection, ByVal Document As Document.IDocument) As Views.CommandCollection

        End Interface

        ''' <summary>
        ''' Uses the default string comparer, so keys here are case-sensitive, unlike Groups and
        ''' SuperGroups.
        ''' </summary>
        Public Class CommandFactories
            Inherits Dictionary(Of String, ICommandFactory)


        End Class

        ''' <summary>
        ''' Deriving from CancelEventArgs lets a handler set Cancel to signal back to whoever raised
        ''' the event.
        ''' </summary>
        Public Class OpenSampleEventArgs
            Inherits ComponentModel.CancelEventArgs

            Public Filename As String

            Public Sub New()
            End Sub

            Public Sub New(ByVal Filename As String)
                Me.Filename = Filename
            End Sub
        End Class

        Public Class MenubarList
            Inherits List(Of MenubarItem)

        End Class

        Public MustInherit Class MenubarItem
            Public Key As String

        End Class

        ''' <summary>
        ''' Items holds a nested MenubarList, so menus form a tree of any depth; it stays Nothing
        ''' until assigned.
        ''' </summary>
        Public MustInherit Class MenubarToolItem
            Inherits MenubarItem


            Public Text As String
            Public Image As Image
            Public Items As MenubarList


        End Class

        Public Class SeparatorMenubarItem
            Inherits MenubarItem

        End Class

        Public Class PredefinedMenubarItem
            Inherits MenubarToolItem

        End Class

        ''' <summary>
        ''' Like SeparatorMenubarItem, it derives straight from MenubarItem, so it carries only a
        ''' Key and no text, image or sub-items.
        ''' </summary>
        Public Class PredefinedSeparatorItem
            Inherits MenubarItem

        End Class

        Public Class CustomMenubarItem
            Inherits MenubarToolItem

            Public Action As IEventHandler(Of EventArgs)

        End Class

        Public Class FeatureMenubarItem
            Inherits CustomMenubarItem

            Public Feature As IFeature


        End Class

        ''' <summary>
        ''' A list of help resources that also has a Text of its own besides the items.
        ''' </summary>
        Public Class HelpResources
            Inherits List(Of HelpResource)

            Public Text As String

        End Class

        Public Class HelpResourceGroups
            Inherits List(Of HelpResources)


        End Class

        ''' <summary>
        ''' Each resource pairs display text and an image with an action; IsRemote starts as False.
        ''' </summary>
        Public Class HelpResource

            Public Image As Image
            Public Text As String
            Public Action As IEventHandler(Of EventArgs)
            Public IsRemote As Boolean = False

        End Class

        '   Summary:
        '       MRU Stack is a stack guaranteed to be devoid of specified item
        '       and therefore not break the [MRU] behaviour.
        Public Class MRUList(Of T)
            Inherits List(Of T)


            '   Summary: Add specified item to the end of list.
            '   Remarks: If an equal item is in the list, it is first removed.
            Public Sub AddItem(ByVal Item As T)
                ' Contains and Remove use T's default equality, and Remove drops the first match.
                ' Because every AddItem removes before adding, a list built only through AddItem
                ' holds at most one copy of each item. Adding b to [a,b,c] gives [a,c,b], so the
                ' item just added is last.
                If Me.Contains(Item) Then
                    Me.Remove(Item)
                End If

                Me.Add(Item)
            End Sub

            '   Summary: Return a MRU stack which excludes specified item.
            Public Function GetStack(ByVal ItemToExclude As T) As Stack(Of T)
                ' Walking front to back and pushing puts the last, most recent item on top. For
                ' [a,b,c] excluding b, Pop returns c and then a. Every entry equal to the excluded
                ' item is skipped.
                Dim Stack As New Stack(Of T)

                For Each item As T In Me
                    If Not item.Equals(ItemToExclude) Then
                        Stack.Push(item)
                    End If
                Next

                Return Stack
            End Function
        End Class


    End Namespace

End Namespace
