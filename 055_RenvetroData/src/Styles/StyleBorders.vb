Option Explicit On
Option Strict On

Imports System.Xml.Serialization
Imports System.ComponentModel

Namespace Styles

    ''' <summary>
    ''' Represents the grouping of the edges of a cell.
    ''' </summary>
    ''' <remarks></remarks>
    <CLSCompliant(True)> _
    <XmlRoot("Borders")> _
    Public Class StyleBorders

        Inherits DataItem

        ''' <summary>
        ''' The edges carry no Xml attributes, so XmlSerializer writes them as elements named after
        ''' the properties. WithEvents lets NotifyPropertyChanged follow whichever border object is
        ''' assigned.
        ''' </summary>
        Dim WithEvents _edgeBottom As StyleBorder
        Dim WithEvents _edgeLeft As StyleBorder
        Dim WithEvents _edgeRight As StyleBorder
        Dim WithEvents _edgeTop As StyleBorder

        ''' <summary>
        ''' Creates a new instance of <see cref="Renvetro.Data.Styles.StyleBorders">StyleBorders</see>
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' Every edge starts as a StyleBorder, but the setters accept Nothing, so
            ' SerializeToHTML checks each edge before use.
            _edgeBottom = New StyleBorder
            _edgeLeft = New StyleBorder
            _edgeRight = New StyleBorder
            _edgeTop = New StyleBorder
        End Sub

        ''' <summary>
        ''' Gets or sets the border of the bottom edge of the cell.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property EdgeBottom() As StyleBorder
            Get
                Return _edgeBottom
            End Get
            Set(ByVal Value As StyleBorder)
                _edgeBottom = Value
                OnPropertyChanged("EdgeBottom")
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the border of the left edge of the cell.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property EdgeLeft() As StyleBorder
            Get
                Return _edgeLeft
            End Get
            Set(ByVal Value As StyleBorder)
                _edgeLeft = Value
                OnPropertyChanged("EdgeLeft")
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the border of the right edge of the cell.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property EdgeRight() As StyleBorder
            Get
                Return _edgeRight
            End Get
            Set(ByVal Value As StyleBorder)
                _edgeRight = Value
                OnPropertyChanged("EdgeRight")
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the border of the top edge of the cell.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property EdgeTop() As StyleBorder
            Get
                Return _edgeTop
            End Get
            Set(ByVal Value As StyleBorder)
                _edgeTop = Value
                OnPropertyChanged("EdgeTop")
            End Set
        End Property

        ''' <summary>
        ''' One handler serves all four edges and forwards sender and arguments unchanged. A
        ''' listener sees the StyleBorder and its property name, not which edge changed.
        ''' </summary>
        Private Sub NotifyPropertyChanged(ByVal sender As Object, _
          ByVal e As PropertyChangedEventArgs) _
          Handles _edgeBottom.PropertyChanged, _
            _edgeLeft.PropertyChanged, _
            _edgeRight.PropertyChanged, _
            _edgeTop.PropertyChanged
            OnPropertyChanged(sender, e)
        End Sub

        ''' <summary>
        ''' Returns the html string that represents this <see cref="Renvetro.Data.Styles.StyleBorders">StyleBorders</see>.
        ''' </summary>
        ''' <returns>Returns a <see cref="String">String</see> expression that represents the html string of this instance of <see cref="Renvetro.Data.Styles.StyleBorders">StyleBorders</see>.</returns>
        ''' <remarks></remarks>
        Public Function SerializeToHTML() As String
            ' Builds a CSS declaration list in the order top, left, right, bottom, with "; " only
            ' between entries and none at the end. Example: a thin black top and a medium red
            ' bottom give "border-top: thin solid black; border-bottom: medium solid red". Returns
            ' Nothing when every edge is Nothing or has weight None.
            Dim result As String = Nothing
            ' The top edge relies on SerializeToHTML returning Nothing for None, while the other
            ' edges test the weight up front.
            If EdgeTop IsNot Nothing Then
                Dim tmp As String = EdgeTop.SerializeToHTML()
                If tmp IsNot Nothing Then
                    result = result & "border-top: " & EdgeTop.SerializeToHTML()
                End If
            End If
            ' The separator goes before the edge text and only when something precedes it. The
            ' EndsWith test keeps it from doubling.
            If EdgeLeft IsNot Nothing AndAlso Not EdgeLeft.Weight = LineWeight.None Then
                If result IsNot Nothing AndAlso Not result.EndsWith("; ") Then
                    result = result & "; "
                End If
                Dim tmp As String = EdgeLeft.SerializeToHTML()
                If tmp IsNot Nothing Then
                    result = result & "border-left: " & EdgeLeft.SerializeToHTML()
                End If
            End If
            If EdgeRight IsNot Nothing AndAlso Not EdgeRight.Weight = LineWeight.None Then
                If result IsNot Nothing AndAlso Not result.EndsWith("; ") Then
                    result = result & "; "
                End If
                Dim tmp As String = EdgeRight.SerializeToHTML()
                If tmp IsNot Nothing Then
                    result = result & "border-right: " & EdgeRight.SerializeToHTML()
                End If
            End If
            If EdgeBottom IsNot Nothing AndAlso Not EdgeBottom.Weight = LineWeight.None Then
                If result IsNot Nothing AndAlso Not result.EndsWith("; ") Then
                    result = result & "; "
                End If
                Dim tmp As String = EdgeBottom.SerializeToHTML()
                If tmp IsNot Nothing Then
                    result = result & "border-bottom: " & EdgeBottom.SerializeToHTML()
                End If
            End If
            Return result
        End Function

    End Class

End Namespace
