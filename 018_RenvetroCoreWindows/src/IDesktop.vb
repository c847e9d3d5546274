Imports Renvetro.Document
Imports Renvetro.Views
Imports System.Drawing

''' <summary>
''' Builds the main window for a given Application, so the caller chooses the concrete desktop.
''' </summary>
Public Delegate Function CreateDesktopDelegate(ByVal Application As Application) As IDesktop

Public Interface IDesktop
#Region "Properties"
    Property Icon() As Icon

    Property DocumentContext() As DocumentContext

    ''' <summary>
    ''' The user settings for this desktop.
    ''' </summary>
    ''' <returns>UserSettings</returns>
    Property UserSettings() As UserSettings

    Sub Show()

    ''' <summary>
    ''' Exit the window
    ''' </summary>
    Sub Close()

    Property CurrentComponent() As IView

    ''' <summary>
    ''' Checks the desktop whether it can close.
    ''' </summary>
    Function CanClose() As Boolean

    Property Commands() As CommandCollection

    ''' <summary>
    ''' Read-only and typed Object, unlike CurrentComponent, which is a settable IView.
    ''' </summary>
    ReadOnly Property CurrentView() As Object

    Property SetupDocumentWhenVisible() As Boolean

#End Region

End Interface
