' Holds one header or footer: three text slots for left, center and right, an optional font,
' visibility, and a UseHeaderFooterEnum choice between default, none or custom content. Every
' setter calls OnPropertyChanged with its property name, and the text getters turn a missing value
' into an empty string.
Imports Renvetro.Data.Styles

Namespace Sections
Public Class HeaderFooterItem : Inherits DataItem
    ''' <summary>
    ''' UseDefault is the first member, so a new item has UseHeaderFooter = UseDefault until it is
    ''' set.
    ''' </summary>
    Public Enum UseHeaderFooterEnum
        UseDefault
        None
        UseCustom
    End Enum

#Region " Private fields "

    Private _visible As Boolean
    Private _textLeft As String
    Private _textCenter As String
    Private _textRight As String
    Private _font As StyleFont
    Private _useHeaderFooter As UseHeaderFooterEnum


#End Region

#Region " Constructors "

    Public Sub New()
        ' Set through the property rather than the field, so the change notification runs and a
        ' new item is visible by default.
        Me.Visible = True
    End Sub

    Public Sub New(ByVal textLeft As String, ByVal textCenter As String, ByVal textRight As String)
        ' Chains to New() first so Visible is True before the texts are assigned; passing Nothing
        ' for a text still reads back as an empty string.
        Me.New()

        Me.TextLeft = textLeft
        Me.TextCenter = textCenter
        Me.TextRight = textRight
    End Sub


#End Region

#Region " Public properties "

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

    <System.Xml.Serialization.XmlElement("TextLeft")> _
    Public Property TextLeft() As String
        Get
            ' The getter stores "" in the field without calling OnPropertyChanged, so reading
            ' never returns Nothing and XmlSerializer writes an empty element rather than skipping
            ' it.
            If Me._textLeft Is Nothing Then
                Me._textLeft = ""
            End If

            Return Me._textLeft
        End Get
        Set(ByVal Value As String)
            Me._textLeft = Value
            OnPropertyChanged("TextLeft")
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("TextCenter")> _
    Public Property TextCenter() As String
        Get
            If Me._textCenter Is Nothing Then
                Me._textCenter = ""
            End If

            Return Me._textCenter
        End Get
        Set(ByVal Value As String)
            Me._textCenter = Value
            OnPropertyChanged("TextCenter")
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("TextRight")> _
    Public Property TextRight() As String
        Get
            If Me._textRight Is Nothing Then
                Me._textRight = ""
            End If

            Return Me._textRight
        End Get
        Set(ByVal Value As String)
            Me._textRight = Value
            OnPropertyChanged("TextRight")
        End Set
    End Property

    ''' <summary>
    ''' No constructor sets a font, so Font stays Nothing until it is assigned.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("Font")> _
    Public Property Font() As StyleFont
        Get
            Return Me._font
        End Get
        Set(ByVal Value As StyleFont)
            Me._font = Value
            OnPropertyChanged("Font")
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("UseHeaderFooter")> _
    Public Overloads Property UseHeaderFooter() As UseHeaderFooterEnum
        Get
            Return Me._useHeaderFooter
        End Get
        Set(ByVal Value As UseHeaderFooterEnum)
            Me._useHeaderFooter = Value
            OnPropertyChanged("UseHeaderFooter")
        End Set
    End Property

#End Region

End Class

End Namespace
