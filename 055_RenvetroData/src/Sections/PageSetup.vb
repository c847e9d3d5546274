' Groups page borders, margins and orientation, and forwards property changes raised inside the
' Margins and StyleBorders objects as its own change notifications.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports Renvetro.Data.Styles

Namespace Sections
Public Class PageSetup : Inherits DataItem
    Public Enum Orientation
        Portrait
        Landscape
    End Enum

#Region " Private fields "

    ''' <summary>
    ''' WithEvents binds the handlers below to whatever instance the field holds; assigning a new
    ''' Margins or Borders moves the handler to the new object and detaches it from the old one.
    ''' </summary>
    Private WithEvents _borders As StyleBorders
    Private WithEvents _margins As Margins
    Private _pageOrientation As Orientation

#End Region


#Region " Constructors "

    ''' <summary>
    ''' Borders is not created here, so no border changes are forwarded until a StyleBorders is
    ''' assigned.
    ''' </summary>
    Public Sub New()
        Me.Margins = New Margins
        Me.PageOrientation = Orientation.Portrait
    End Sub


#End Region

#Region " Public properties "

    <System.Xml.Serialization.XmlElement("Borders")> _
    Public Shadows Property Borders() As StyleBorders
        Get
            Return Me._borders
        End Get
        Set(ByVal Value As StyleBorders)
            Me._borders = Value
            OnPropertyChanged("Borders")
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("Margins")> _
    Public Overloads Property Margins() As Margins
        Get
            Return Me._margins
        End Get
        Set(ByVal Value As Margins)
            Me._margins = Value
            OnPropertyChanged("Margins")
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("PageOrientation")> _
    Public Overloads Property PageOrientation() As Orientation
        Get
            Return Me._pageOrientation
        End Get
        Set(ByVal Value As Orientation)
            Me._pageOrientation = Value
            OnPropertyChanged("PageOrientation")
        End Set
    End Property

#End Region

    Private Sub _margins_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _margins.PropertyChanged
        ' The child is passed on as sender together with its own event arguments, rather than a
        ' new "Margins" property name.
        OnPropertyChanged(sender, e)
    End Sub

    Private Sub _borders_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _borders.PropertyChanged
        OnPropertyChanged(sender, e)
    End Sub
End Class

End Namespace
