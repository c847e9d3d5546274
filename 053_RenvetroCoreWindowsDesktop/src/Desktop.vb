' Declares the main desktop window as a Windows Forms form that also acts as a view and a wizard
' navigator. It holds the toolbar, menu and file dialog controls, along with fields for window
' placement, full-screen and pad state, the current view and the command collection. Its events
' for navigation, wizard back and next, and full-screen changes let other parts of the program
' react to this form. The string constants name the commands it works with, and Dispose releases
' the component container before the base form cleans up.
Imports Renvetro.GUI
Imports Renvetro.Outline
Imports System.Drawing.Printing
Imports Renvetro.Data
Imports System.Windows.Forms
Imports Renvetro.Views
Imports Renvetro.Wizard
Imports Renvetro.Import
Imports Renvetro.Document
Imports System.ComponentModel.Design
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Desktop
    Inherits Form
    Implements IWindowsDesktop, IView, IWizardNavigator

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents so that handler methods can attach to these controls through Handles
    ''' clauses, and so that swapping a control instance moves its handlers to the new instance.
    ''' </summary>
    Friend WithEvents ToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents OutlineToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents HomeToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrintToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrintPreviewToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ReportsToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ResourcesToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SamplesToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents IntroToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ReviewToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SamplesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveAsTemplateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendToToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HomeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IntroToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BackupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestoreToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintPreviewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReportsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Help_ContextToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Flags for the current position at the start or end of a sequence, kept beside the wizard
    ''' back and next events.
    ''' </summary>
    Private _AtEnd As Boolean
    Private _AtStart As Boolean
    ''' <summary>
    ''' A saved point and size, which can be used with WasMaximized to put the window back after a
    ''' temporary layout change.
    ''' </summary>
    Private LastLocation As Drawing.Point
    Private LastSize As Drawing.Size

    ''' <summary>
    ''' ToolStrip items that belong to the current page rather than to the fixed menus.
    ''' </summary>
    Private PageSpecificMenuitems As List(Of ToolStripItem)


    ''' <summary>
    ''' Typed as Object so that any kind of view can be stored here, which means callers must cast
    ''' it before use.
    ''' </summary>
    Private _CurrentView As Object


    ''' <summary>
    ''' The command collection that the command identifier strings below refer to.
    ''' </summary>
    Private _Commands As CommandCollection

    ''' <summary>
    ''' Inside this class this field shadows System.Windows.Forms.Application, so an unqualified
    ''' Application refers to this field and the Windows Forms type needs its full name.
    ''' </summary>
    Private Application As Application

    ''' <summary>
    ''' What is the current type of document
    ''' </summary>
    ''' <remarks></remarks>
    Private DocumentType As SettingItem

    Private WasMaximized As Boolean
    ''' <summary>
    ''' The Implements clause fulfils the IView contract, so code that holds this form as an IView
    ''' can subscribe to Navigate.
    ''' </summary>
    Public Event Navigate As NavigateDelegate Implements IView.Navigate

    Public Event OnBack As IWizardNavigator.OnBackEventHandler Implements IWizardNavigator.OnBack
    Public Event OnNext As IWizardNavigator.OnNextEventHandler Implements IWizardNavigator.OnNext
    Private SettingsItems As List(Of ToolStripMenuItem)
    ''' <summary>
    ''' Outline objects held by the desktop.
    ''' </summary>
    Private Outlines As List(Of OutlineBase)

    ''' <summary>
    ''' Full-screen and pad state, with the visibility of the task list and outline saved in the two
    ''' fields below it.
    ''' </summary>
    Private _PadView As Boolean
    Private _FullScreen As Boolean
    Private TaskListWasVisible As Boolean
    Private OutlineWasVisible As Boolean

    ''' <summary>
    ''' Uses the delegate type defined by IWindowsDesktop.
    ''' </summary>
    Public Event FullScreenChanged As IWindowsDesktop.FullScreenChangedEventHandler

    ''' <summary>
    ''' These values are the literal command identifiers, so renaming a value changes the identifier
    ''' that is used at run time.
    ''' </summary>
    Const CommandId_SecurePlan As String = "secureplan"
    Const CommandId_Export As String = "export"
    Const CommandId_Import As String = "import"
    Const CommandId_Backup As String = "backup"
    Const CommandId_Restore As String = "restore"
    Const CommandId_Review As String = "review"

    Const CommandId_Print As String = "print"
    Const CommandId_PrintPreview As String = "printPreview"
    Const CommandId_PrintOptions As String = "printOptions"

    Const CommandId_Notes As String = "notes"
    Const CommandId_Properties As String = "properties"

    Const CommandId_Find As String = "find"
    Const CommandId_Replace As String = "findAndReplace"
    Const CommandId_Spellcheck As String = "spellcheck"
    Const CommandId_Thesaurus As String = "thesaurus"

    ''' <summary>
    ''' Flags for whether a save, or some other operation, is already running.
    ''' </summary>
    Private InSave As Boolean
    Private InProgress As Boolean

    ''' <summary>
    ''' P/Invoke binding to the Windows RegisterApplicationRestart function, which asks the system
    ''' to restart the process with the given command line after a crash, a hang or an update. The
    ''' result is an HRESULT, where zero means success; because it is declared UInteger, failure
    ''' codes show up as large unsigned values.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="RegisterApplicationRestart", CharSet:=CharSet.Auto)> _
    Public Shared Function RegisterApplicationRestart(ByVal pszCommandline_ As String, ByVal dwFlags As Integer) As UInteger
    End Function

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing when the designer created no container items, and the Dispose
        ' call on it only runs on the explicit disposing path, not from a finalizer.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on both paths so that the form and its window handle are always released.
        MyBase.Dispose(disposing)
    End Sub

End Class
