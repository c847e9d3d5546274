' Holds item numbering settings (visibility, restart and style) and the set of type names they
' apply to, stored in a collection keyed by the name itself.
Imports System.Collections.ObjectModel

Namespace Sections
''' <summary>
''' Each string is its own key, so names can be looked up or removed by value, and adding the same
''' name twice throws; keys compare case-sensitively, so "Step" and "step" can both be added.
''' </summary>
Public Class TypeNameCollection : Inherits KeyedCollection(Of String, String)
#Region " Overrides "

    Protected Overrides Function GetKeyForItem(ByVal item As String) As String
        Return item
    End Function

#End Region
End Class
Public Class ItemNumbering : Inherits DataItem
    Public Enum NumberingStyle
        ''' <summary>
        ''' The single defined style; it is also the field's initial value.
        ''' </summary>
        defaultNumberingStyle
    End Enum

#Region " Private fields "

    Private _visible As Boolean = True
    Private _restart As Boolean = True
    Private _style As NumberingStyle = NumberingStyle.defaultNumberingStyle
    ''' <summary>
    ''' Both constructors create an empty collection, so it is Nothing only if it is explicitly set
    ''' to Nothing.
    ''' </summary>
    Private _applyToTypes As TypeNameCollection


#End Region

#Region " Constructors "

    Public Sub New()
        ' Reassigning the initial True values through the setters leaves them unchanged but runs
        ' each setter's OnPropertyChanged.
        Me.Visible = Me.Visible
        Me.Restart = Me.Restart
        Me.Style = NumberingStyle.defaultNumberingStyle
        Me.ApplyToTypes = New TypeNameCollection
    End Sub

    ''' <summary>
    ''' This constructor does not call New(), so it creates ApplyToTypes itself.
    ''' </summary>
    Public Sub New(ByVal visible As Boolean, ByVal restartNumbering As Boolean, ByVal style As NumberingStyle)
        Me.Visible = visible
        Me.Restart = restartNumbering
        Me.Style = style
        Me.ApplyToTypes = New TypeNameCollection
    End Sub


#End Region

#Region " Public properties "

    <System.Xml.Serialization.XmlElement("Restart")> _
    Public Overloads Property Restart() As Boolean
        Get
            Return Me._restart
        End Get
        Set(ByVal Value As Boolean)
            Me._restart = Value
            OnPropertyChanged("Restart")
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("Style")> _
    Public Property Style() As NumberingStyle
        Get
            Return Me._style
        End Get
        Set(ByVal Value As NumberingStyle)
            Me._style = Value
            OnPropertyChanged("Style")
        End Set
    End Property

    ''' <summary>
    ''' Serialized as an ApplyToTypes element holding one TypeName element per entry; adding to the
    ''' collection raises no notification, and only replacing the whole collection does.
    ''' </summary>
    <System.Xml.Serialization.XmlArray("ApplyToTypes"), System.Xml.Serialization.XmlArrayItem("TypeName")> _
    Public Property ApplyToTypes() As TypeNameCollection
        Get
            Return _applyToTypes
        End Get
        Set(ByVal value As TypeNameCollection)
            _applyToTypes = value
            OnPropertyChanged("ApplyToTypes")
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("Visible")> _
Public Overloads Property Visible() As Boolean
        Get
            Return Me._visible
        End Get
        Set(ByVal Value As Boolean)
            Me._visible = Value
            OnPropertyChanged("Visible")
        End Set
    End Property

#End Region

End Class
End Namespace
