Imports System.Xml.Serialization
Imports Renvetro.Tables

''' <summary>
''' A table of the plan. Its data is kept as table blocks (the workbook ranges of the table); the
''' table definition says how the blocks sit in the workbook. Saving a block saves the table.
''' </summary>
<XmlRoot("TableItem")> _
Public Class TableItem
    Inherits PlanItem

    ''' <summary>
    ''' SectionDefault takes the section's table style; the others name a table style theme as
    ''' PublishTableDefaultStyle does.
    ''' </summary>
    Public Enum PublishTableStyle As Integer
        SectionDefault = 0
        Classic1 = 1
        Colorful2 = 2
        Columns5 = 3
        Simple1 = 4
        List6 = 5
        Normal = 6
    End Enum

    Private _tableblocks As RangeItemCollection
    Private _publishStyle As PublishTableStyle = PublishTableStyle.SectionDefault
    Private _printArea As String

    Public Sub New()
        MyBase.New()
        MyClass.Tableblocks = New RangeItemCollection
    End Sub

    ''' <summary>
    ''' Every block in the collection reports its Save to this table.
    ''' </summary>
    <XmlArray("TableBlocks"), XmlArrayItem("Block")> _
    Public Overridable Property Tableblocks() As RangeItemCollection
        Get
            Return _tableblocks
        End Get
        Set(ByVal value As RangeItemCollection)
            _tableblocks = value
            If _tableblocks IsNot Nothing Then
                _tableblocks.UpdateRangeItemHandler = AddressOf NotifyUpdateRangeItem
            End If
        End Set
    End Property

    <XmlElement("PublishStyle")> _
    Public Property PublishStyle() As PublishTableStyle
        Get
            Return _publishStyle
        End Get
        Set(ByVal value As PublishTableStyle)
            _publishStyle = value
            OnPropertyChanged("PublishStyle")
        End Set
    End Property

    ''' <summary>
    ''' The print area of a user-added table, as the print area commands give it; Nothing when none
    ''' is set.
    ''' </summary>
    <XmlElement("PrintArea")> _
    Public Property PrintArea() As String
        Get
            Return _printArea
        End Get
        Set(ByVal value As String)
            _printArea = value
            OnPropertyChanged("PrintArea")
        End Set
    End Property

    ''' <summary>
    ''' A block's changes are kept in the plan by saving the table that holds it.
    ''' </summary>
    Private Sub NotifyUpdateRangeItem(ByVal sender As Object, ByRef e As UpdateDataItemEventArgs)
        Select Case e.Action
            Case UpdateDataItemAction.Save, UpdateDataItemAction.SaveOptimized, UpdateDataItemAction.SaveIfPresent
                Me.Save()
                e.Result = True
        End Select
    End Sub

End Class
