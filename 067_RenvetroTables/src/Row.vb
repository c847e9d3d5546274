Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.Serialization
Imports Renvetro.Data
Imports Renvetro.Data.Styles
Imports Renvetro.Fact
Imports Renvetro.Views
Imports Renvetro.Editor

''' <summary>
''' Row model backed by a CellCollection. Only the cells (as "C" elements), IsHidden and
''' ClassStyleID are written to XML. The 105 ColumnNNN properties, Instruction and
''' InsertRemoveCommand are marked XmlIgnore. The column texts are rebuilt from the cells after a
''' load, and the other two are not kept.
''' </summary>
<CLSCompliant(True)> _
<XmlRoot("Row")> _
Public Class Row
    Implements IRow
    Implements INotifyPropertyChanged


    ''' <summary>
    ''' Both style events are raised only by forwarding from the cell collection. The sender is the
    ''' one the collection passed, not this row.
    ''' </summary>
    Public Event GetStyle(sender As Object, e As GetStyleEventArgs) Implements IRow.GetStyle
    Public Event GetNumberFormat(sender As Object, e As GetNumberFormatEventArgs) Implements IRow.GetNumberFormat
    ''' <summary>
    ''' Raised once for every column write and once per cell by Refresh. The property name is
    ''' "Column" plus a three-digit column number.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Not serialized, so a row read back from XML starts at InsertRemoveEnum.None.
    ''' </summary>
    <XmlIgnore()> _
    Public InsertRemoveCommand As InsertRemoveEnum = InsertRemoveEnum.None
    ''' <summary>
    ''' The XML attributes on this class belong to XmlSerializer, which needs a public parameterless
    ''' constructor. Starting with an empty collection lets column reads and writes grow it straight
    ''' away.
    ''' </summary>
    Public Sub New()

        ' A new row has zero cells, so Refresh raises nothing and Serialize writes no "C" elements
        ' until a column is read or written or Cells is replaced.
        _cells = New CellCollection

    End Sub

#Region " private member variables "
    ''' <summary>
    ''' WithEvents: assigning a new collection through Cells moves the GetStyle and GetNumberFormat
    ''' handlers to it. The forwarding below keeps working after the collection is replaced or
    ''' loaded.
    ''' </summary>
    Private WithEvents _cells As CellCollection
    ''' <summary>
    ''' Defaults to False for a new row. It is only stored here; setting it raises no
    ''' PropertyChanged.
    ''' </summary>
    Private _isHidden As Boolean
    ''' <summary>
    ''' Starts as Nothing. XmlSerializer leaves out a string attribute whose value is Nothing, so a
    ''' row with no class style writes no "C" attribute and reads back as Nothing.
    ''' </summary>
    Private _classStyleID As String
    ''' <summary>
    ''' Kept in memory only; see the Instruction property.
    ''' </summary>
    Private _instruction As String
#End Region

#Region " IRow "

    ''' <summary>
    ''' Accepts only a CellCollection. Any other ICellCollection makes CType throw
    ''' InvalidCastException, while Nothing passes through as Nothing.
    ''' </summary>
    Private Property IRow_Cells As ICellCollection Implements IRow.Cells
        Get
            ' Hands back whatever the Cells property holds, so changes made through IRow.Cells act
            ' on this row's own collection.
            Return Cells
        End Get
        Set(ByVal value As ICellCollection)
            ' Goes through the Cells setter, so the WithEvents field is rewired the same way as a
            ' direct assignment. No PropertyChanged is raised here either.
            Cells = CType(value, CellCollection)
        End Set
    End Property
#End Region

#Region " public properties "

    ''' <summary>
    ''' Written as repeated "C" elements, one per cell. Nothing is allowed here: column getters then
    ''' return Nothing, column setters do nothing, and Refresh raises no events.
    ''' </summary>
    <XmlElement("C")> _
    Property Cells As CellCollection
        Get
            ' Returns the field itself. Columns, Refresh and ApplyFormat all read through this
            ' getter, so they follow whatever collection was last assigned.
            Return _cells
        End Get
        Set(value As CellCollection)
            ' Replacing the collection raises no PropertyChanged. Bound views keep showing the old
            ' texts until Refresh is called, which raises one change per cell of the new
            ' collection.
            _cells = value
        End Set
    End Property

#End Region

#Region " public methods "
    ''' <summary>
    ''' Counterpart of Serialize. The helper is built around this instance.
    ''' </summary>
    Public Sub Deserialize(serializedData As String) Implements IRow.Deserialize
        ' Deserialize is a Sub with no result, so anything loaded can reach the caller only
        ' through this instance.
        Dim serializer As New XMLSerializerHelper(Of Row)(Me)
        ' No PropertyChanged is raised here. Refresh is the method in this class that announces
        ' every column after the cells change.
        serializer.Deserialize(serializedData)
    End Sub

    ''' <summary>
    ''' Output holds only what the XmlIgnore marks leave: the cells, IsHidden and ClassStyleID.
    ''' </summary>
    Public Function Serialize() As String Implements IRow.Serialize
        ' Builds a helper around this instance in the same way Deserialize does, so both
        ' directions use the XmlSerializer marks on Row.
        Dim serializer As New XMLSerializerHelper(Of Row)(Me)
        ' The returned string is whatever the helper produces for this row's current cells,
        ' IsHidden and ClassStyleID.
        Return serializer.Serialize
    End Function

    ''' <summary>
    ''' Written as an attribute on the Row element, next to the "C" attribute that holds
    ''' ClassStyleID.
    ''' </summary>
    <XmlAttribute("IsHidden")>
    Property IsHidden As Boolean Implements IRow.IsHidden
        Get
            Return _isHidden
        End Get
        Set(value As Boolean)
            _isHidden = value
        End Set
    End Property

    ''' <summary>
    ''' Column numbers are 1-based, so column n is Cells(n - 1). Reading first pads the row with new
    ''' cells, so even a getter changes Cells. For example, reading column 10 on a row of 3 cells
    ''' adds 7 cells. A result of Nothing can mean a cell whose Text is Nothing or a failed read.
    ''' </summary>
    Private Function GetColumnText(index As Integer) As String
        ' A single Try covers both the padding and the lookup. For example, index 0 skips the
        ' loop, because Count < 0 is never true, and then Cells(-1) throws, so the result is
        ' Nothing. A Cells of Nothing throws on Count and also ends in Nothing.
        Try
            ' Runs zero times when the cell already exists.
            While Cells.Count < index
                ' The loop stops only when Count reaches index, so it depends on each AddNew
                ' making the collection grow.
                Cells.AddNew()
            End While
            ' Converts the 1-based column to the 0-based cell position, so column 1 reads Cells(0)
            ' and column 105 reads Cells(104).
            Return Cells(index - 1).Text
        Catch
            ' Returned whenever the padding or the lookup throws.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same 1-based padding as GetColumnText. If anything throws, the exception is swallowed, no
    ''' PropertyChanged is raised and the caller returns normally.
    ''' </summary>
    Private Sub SetColumnText(index As Integer, value As String)
        ' Failures end here silently. An index of 0 or less, or a Cells of Nothing, leaves the row
        ' unchanged except for any cells already added by the padding, and raises no event.
        Try
            ' For example, writing column 105 on an empty row adds 105 cells before the write.
            ' Every new cell except the last keeps whatever AddNew gave it.
            While Cells.Count < index
                Cells.AddNew()
            End While
            ' Text is set before Formula is cleared. If setting Text throws, the old formula stays
            ' and no event is raised, because the catch skips both later steps.
            Cells(index - 1).Text = value
            ' Text written to a column replaces any formula, so the cell holds the plain value.
            Cells(index - 1).Formula = Nothing
            ' For example, index 7 gives "Column007", which matches the property name so bound
            ' views refresh that column. Raised even when the new value equals the old one.
            OnPropertyChanged("Column" & index.ToString("000"))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Each ColumnNNN is a view over one cell and is kept out of the XML so the text is not stored
    ''' twice. Column001 through Column105 differ only in the index they pass.
    ''' </summary>
    <XmlIgnore()> _
    Property Column001 As String Implements IRow.Column001
        Get
            ' Maps to Cells(0). On an empty row this read adds one cell.
            Return GetColumnText(1)
        End Get
        Set(value As String)
            SetColumnText(1, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column002 As String Implements IRow.Column002
        Get
            ' Maps to Cells(1). On a row with one cell, reading pads exactly one more cell.
            Return GetColumnText(2)
        End Get
        Set(value As String)
            SetColumnText(2, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column003 As String Implements IRow.Column003
        Get
            Return GetColumnText(3)
        End Get
        Set(value As String)
            SetColumnText(3, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column004 As String Implements IRow.Column004
        Get
            Return GetColumnText(4)
        End Get
        Set(value As String)
            SetColumnText(4, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column005 As String Implements IRow.Column005
        Get
            Return GetColumnText(5)
        End Get
        Set(value As String)
            SetColumnText(5, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column006 As String Implements IRow.Column006
        Get
            Return GetColumnText(6)
        End Get
        Set(value As String)
            SetColumnText(6, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column007 As String Implements IRow.Column007
        Get
            Return GetColumnText(7)
        End Get
        Set(value As String)
            SetColumnText(7, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column008 As String Implements IRow.Column008
        Get
            Return GetColumnText(8)
        End Get
        Set(value As String)
            SetColumnText(8, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column009 As String Implements IRow.Column009
        Get
            Return GetColumnText(9)
        End Get
        Set(value As String)
            SetColumnText(9, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column010 As String Implements IRow.Column010
        Get
            ' Maps to Cells(9). On a row of 4 cells this read first adds 6 cells, leaving 10.
            Return GetColumnText(10)
        End Get
        Set(value As String)
            SetColumnText(10, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column011 As String Implements IRow.Column011
        Get
            Return GetColumnText(11)
        End Get
        Set(value As String)
            SetColumnText(11, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column012 As String Implements IRow.Column012
        Get
            Return GetColumnText(12)
        End Get
        Set(value As String)
            SetColumnText(12, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column013 As String Implements IRow.Column013
        Get
            Return GetColumnText(13)
        End Get
        Set(value As String)
            SetColumnText(13, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column014 As String Implements IRow.Column014
        Get
            Return GetColumnText(14)
        End Get
        Set(value As String)
            SetColumnText(14, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column015 As String Implements IRow.Column015
        Get
            Return GetColumnText(15)
        End Get
        Set(value As String)
            SetColumnText(15, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column016 As String Implements IRow.Column016
        Get
            Return GetColumnText(16)
        End Get
        Set(value As String)
            SetColumnText(16, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column017 As String Implements IRow.Column017
        Get
            Return GetColumnText(17)
        End Get
        Set(value As String)
            SetColumnText(17, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column018 As String Implements IRow.Column018
        Get
            Return GetColumnText(18)
        End Get
        Set(value As String)
            SetColumnText(18, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column019 As String Implements IRow.Column019
        Get
            Return GetColumnText(19)
        End Get
        Set(value As String)
            SetColumnText(19, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column020 As String Implements IRow.Column020
        Get
            ' Maps to Cells(19). A row of 25 cells is not padded here, because Count is already at
            ' least 20.
            Return GetColumnText(20)
        End Get
        Set(value As String)
            SetColumnText(20, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column021 As String Implements IRow.Column021
        Get
            Return GetColumnText(21)
        End Get
        Set(value As String)
            SetColumnText(21, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column022 As String Implements IRow.Column022
        Get
            Return GetColumnText(22)
        End Get
        Set(value As String)
            SetColumnText(22, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column023 As String Implements IRow.Column023
        Get
            Return GetColumnText(23)
        End Get
        Set(value As String)
            SetColumnText(23, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column024 As String Implements IRow.Column024
        Get
            Return GetColumnText(24)
        End Get
        Set(value As String)
            SetColumnText(24, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column025 As String Implements IRow.Column025
        Get
            Return GetColumnText(25)
        End Get
        Set(value As String)
            SetColumnText(25, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column026 As String Implements IRow.Column026
        Get
            Return GetColumnText(26)
        End Get
        Set(value As String)
            SetColumnText(26, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column027 As String Implements IRow.Column027
        Get
            Return GetColumnText(27)
        End Get
        Set(value As String)
            SetColumnText(27, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column028 As String Implements IRow.Column028
        Get
            Return GetColumnText(28)
        End Get
        Set(value As String)
            SetColumnText(28, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column029 As String Implements IRow.Column029
        Get
            Return GetColumnText(29)
        End Get
        Set(value As String)
            SetColumnText(29, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column030 As String Implements IRow.Column030
        Get
            Return GetColumnText(30)
        End Get
        Set(value As String)
            SetColumnText(30, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column031 As String Implements IRow.Column031
        Get
            Return GetColumnText(31)
        End Get
        Set(value As String)
            SetColumnText(31, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column032 As String Implements IRow.Column032
        Get
            Return GetColumnText(32)
        End Get
        Set(value As String)
            SetColumnText(32, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column033 As String Implements IRow.Column033
        Get
            Return GetColumnText(33)
        End Get
        Set(value As String)
            SetColumnText(33, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column034 As String Implements IRow.Column034
        Get
            Return GetColumnText(34)
        End Get
        Set(value As String)
            SetColumnText(34, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column035 As String Implements IRow.Column035
        Get
            ' Maps to Cells(34). On an empty row, reading it leaves 35 cells, so a later Refresh
            ' raises Column001 through Column035.
            Return GetColumnText(35)
        End Get
        Set(value As String)
            SetColumnText(35, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column036 As String Implements IRow.Column036
        Get
            Return GetColumnText(36)
        End Get
        Set(value As String)
            SetColumnText(36, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column037 As String Implements IRow.Column037
        Get
            Return GetColumnText(37)
        End Get
        Set(value As String)
            SetColumnText(37, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column038 As String Implements IRow.Column038
        Get
            Return GetColumnText(38)
        End Get
        Set(value As String)
            SetColumnText(38, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column039 As String Implements IRow.Column039
        Get
            Return GetColumnText(39)
        End Get
        Set(value As String)
            SetColumnText(39, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column040 As String Implements IRow.Column040
        Get
            Return GetColumnText(40)
        End Get
        Set(value As String)
            SetColumnText(40, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column041 As String Implements IRow.Column041
        Get
            Return GetColumnText(41)
        End Get
        Set(value As String)
            SetColumnText(41, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column042 As String Implements IRow.Column042
        Get
            Return GetColumnText(42)
        End Get
        Set(value As String)
            SetColumnText(42, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column043 As String Implements IRow.Column043
        Get
            Return GetColumnText(43)
        End Get
        Set(value As String)
            SetColumnText(43, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column044 As String Implements IRow.Column044
        Get
            Return GetColumnText(44)
        End Get
        Set(value As String)
            SetColumnText(44, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column045 As String Implements IRow.Column045
        Get
            Return GetColumnText(45)
        End Get
        Set(value As String)
            SetColumnText(45, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column046 As String Implements IRow.Column046
        Get
            Return GetColumnText(46)
        End Get
        Set(value As String)
            SetColumnText(46, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column047 As String Implements IRow.Column047
        Get
            Return GetColumnText(47)
        End Get
        Set(value As String)
            SetColumnText(47, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column048 As String Implements IRow.Column048
        Get
            Return GetColumnText(48)
        End Get
        Set(value As String)
            SetColumnText(48, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column049 As String Implements IRow.Column049
        Get
            Return GetColumnText(49)
        End Get
        Set(value As String)
            SetColumnText(49, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column050 As String Implements IRow.Column050
        Get
            ' Maps to Cells(49). On a row of 12 cells this read adds 38 cells, leaving 50.
            Return GetColumnText(50)
        End Get
        Set(value As String)
            SetColumnText(50, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column051 As String Implements IRow.Column051
        Get
            Return GetColumnText(51)
        End Get
        Set(value As String)
            SetColumnText(51, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column052 As String Implements IRow.Column052
        Get
            Return GetColumnText(52)
        End Get
        Set(value As String)
            SetColumnText(52, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column053 As String Implements IRow.Column053
        Get
            Return GetColumnText(53)
        End Get
        Set(value As String)
            SetColumnText(53, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column054 As String Implements IRow.Column054
        Get
            Return GetColumnText(54)
        End Get
        Set(value As String)
            SetColumnText(54, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column055 As String Implements IRow.Column055
        Get
            Return GetColumnText(55)
        End Get
        Set(value As String)
            SetColumnText(55, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column056 As String Implements IRow.Column056
        Get
            Return GetColumnText(56)
        End Get
        Set(value As String)
            SetColumnText(56, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column057 As String Implements IRow.Column057
        Get
            Return GetColumnText(57)
        End Get
        Set(value As String)
            SetColumnText(57, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column058 As String Implements IRow.Column058
        Get
            Return GetColumnText(58)
        End Get
        Set(value As String)
            SetColumnText(58, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column059 As String Implements IRow.Column059
        Get
            Return GetColumnText(59)
        End Get
        Set(value As String)
            SetColumnText(59, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column060 As String Implements IRow.Column060
        Get
            ' Maps to Cells(59). After this read, Serialize writes at least 60 "C" elements,
            ' because the padded cells stay in Cells.
            Return GetColumnText(60)
        End Get
        Set(value As String)
            SetColumnText(60, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column061 As String Implements IRow.Column061
        Get
            Return GetColumnText(61)
        End Get
        Set(value As String)
            SetColumnText(61, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column062 As String Implements IRow.Column062
        Get
            Return GetColumnText(62)
        End Get
        Set(value As String)
            SetColumnText(62, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column063 As String Implements IRow.Column063
        Get
            Return GetColumnText(63)
        End Get
        Set(value As String)
            SetColumnText(63, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column064 As String Implements IRow.Column064
        Get
            Return GetColumnText(64)
        End Get
        Set(value As String)
            SetColumnText(64, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column065 As String Implements IRow.Column065
        Get
            Return GetColumnText(65)
        End Get
        Set(value As String)
            SetColumnText(65, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column066 As String Implements IRow.Column066
        Get
            Return GetColumnText(66)
        End Get
        Set(value As String)
            SetColumnText(66, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column067 As String Implements IRow.Column067
        Get
            Return GetColumnText(67)
        End Get
        Set(value As String)
            SetColumnText(67, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column068 As String Implements IRow.Column068
        Get
            Return GetColumnText(68)
        End Get
        Set(value As String)
            SetColumnText(68, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column069 As String Implements IRow.Column069
        Get
            Return GetColumnText(69)
        End Get
        Set(value As String)
            SetColumnText(69, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column070 As String Implements IRow.Column070
        Get
            ' Maps to Cells(69). On a row of 70 or more cells the loop runs zero times.
            Return GetColumnText(70)
        End Get
        Set(value As String)
            SetColumnText(70, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column071 As String Implements IRow.Column071
        Get
            Return GetColumnText(71)
        End Get
        Set(value As String)
            SetColumnText(71, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column072 As String Implements IRow.Column072
        Get
            Return GetColumnText(72)
        End Get
        Set(value As String)
            SetColumnText(72, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column073 As String Implements IRow.Column073
        Get
            Return GetColumnText(73)
        End Get
        Set(value As String)
            SetColumnText(73, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column074 As String Implements IRow.Column074
        Get
            Return GetColumnText(74)
        End Get
        Set(value As String)
            SetColumnText(74, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column075 As String Implements IRow.Column075
        Get
            Return GetColumnText(75)
        End Get
        Set(value As String)
            SetColumnText(75, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column076 As String Implements IRow.Column076
        Get
            Return GetColumnText(76)
        End Get
        Set(value As String)
            SetColumnText(76, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column077 As String Implements IRow.Column077
        Get
            Return GetColumnText(77)
        End Get
        Set(value As String)
            SetColumnText(77, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column078 As String Implements IRow.Column078
        Get
            Return GetColumnText(78)
        End Get
        Set(value As String)
            SetColumnText(78, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column079 As String Implements IRow.Column079
        Get
            Return GetColumnText(79)
        End Get
        Set(value As String)
            SetColumnText(79, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column080 As String Implements IRow.Column080
        Get
            Return GetColumnText(80)
        End Get
        Set(value As String)
            SetColumnText(80, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column081 As String Implements IRow.Column081
        Get
            Return GetColumnText(81)
        End Get
        Set(value As String)
            SetColumnText(81, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column082 As String Implements IRow.Column082
        Get
            Return GetColumnText(82)
        End Get
        Set(value As String)
            SetColumnText(82, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column083 As String Implements IRow.Column083
        Get
            Return GetColumnText(83)
        End Get
        Set(value As String)
            SetColumnText(83, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column084 As String Implements IRow.Column084
        Get
            Return GetColumnText(84)
        End Get
        Set(value As String)
            ' Writes Cells(83). On a row of 80 cells this adds 4 cells, writes the text into the
            ' last one and raises "Column084".
            SetColumnText(84, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column085 As String Implements IRow.Column085
        Get
            Return GetColumnText(85)
        End Get
        Set(value As String)
            SetColumnText(85, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column086 As String Implements IRow.Column086
        Get
            Return GetColumnText(86)
        End Get
        Set(value As String)
            SetColumnText(86, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column087 As String Implements IRow.Column087
        Get
            Return GetColumnText(87)
        End Get
        Set(value As String)
            SetColumnText(87, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column088 As String Implements IRow.Column088
        Get
            Return GetColumnText(88)
        End Get
        Set(value As String)
            SetColumnText(88, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column089 As String Implements IRow.Column089
        Get
            Return GetColumnText(89)
        End Get
        Set(value As String)
            SetColumnText(89, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column090 As String Implements IRow.Column090
        Get
            Return GetColumnText(90)
        End Get
        Set(value As String)
            SetColumnText(90, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column091 As String Implements IRow.Column091
        Get
            Return GetColumnText(91)
        End Get
        Set(value As String)
            SetColumnText(91, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column092 As String Implements IRow.Column092
        Get
            Return GetColumnText(92)
        End Get
        Set(value As String)
            SetColumnText(92, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column093 As String Implements IRow.Column093
        Get
            Return GetColumnText(93)
        End Get
        Set(value As String)
            SetColumnText(93, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column094 As String Implements IRow.Column094
        Get
            Return GetColumnText(94)
        End Get
        Set(value As String)
            SetColumnText(94, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column095 As String Implements IRow.Column095
        Get
            Return GetColumnText(95)
        End Get
        Set(value As String)
            SetColumnText(95, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column096 As String Implements IRow.Column096
        Get
            Return GetColumnText(96)
        End Get
        Set(value As String)
            SetColumnText(96, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column097 As String Implements IRow.Column097
        Get
            Return GetColumnText(97)
        End Get
        Set(value As String)
            SetColumnText(97, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column098 As String Implements IRow.Column098
        Get
            Return GetColumnText(98)
        End Get
        Set(value As String)
            SetColumnText(98, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column099 As String Implements IRow.Column099
        Get
            Return GetColumnText(99)
        End Get
        Set(value As String)
            SetColumnText(99, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column100 As String Implements IRow.Column100
        Get
            ' Maps to Cells(99). The "000" format gives "Column100" for the setter's event, which
            ' matches this property's name.
            Return GetColumnText(100)
        End Get
        Set(value As String)
            SetColumnText(100, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column101 As String Implements IRow.Column101
        Get
            Return GetColumnText(101)
        End Get
        Set(value As String)
            SetColumnText(101, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column102 As String Implements IRow.Column102
        Get
            Return GetColumnText(102)
        End Get
        Set(value As String)
            SetColumnText(102, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column103 As String Implements IRow.Column103
        Get
            Return GetColumnText(103)
        End Get
        Set(value As String)
            SetColumnText(103, value)
        End Set
    End Property

    <XmlIgnore()> _
    Property Column104 As String Implements IRow.Column104
        Get
            Return GetColumnText(104)
        End Get
        Set(value As String)
            SetColumnText(104, value)
        End Set
    End Property

    ''' <summary>
    ''' Last column property. Cells past the 105th are reachable only through Cells.
    ''' </summary>
    <XmlIgnore()> _
    Property Column105 As String Implements IRow.Column105
        Get
            ' Maps to Cells(104). On an empty row this read adds 105 cells.
            Return GetColumnText(105)
        End Get
        Set(value As String)
            SetColumnText(105, value)
        End Set
    End Property

#End Region

#Region " EventHanlers "

    ''' <summary>
    ''' Forwards the original sender unchanged, so handlers see the cell collection's sender rather
    ''' than this row.
    ''' </summary>
    Private Sub _cells_GetNumberFormat(sender As Object, e As GetNumberFormatEventArgs) Handles _cells.GetNumberFormat
        ' If nothing handles this row's GetNumberFormat, RaiseEvent does nothing and e goes back
        ' to the collection's raiser untouched by this row.
        RaiseEvent GetNumberFormat(sender, e)
    End Sub

    Private Sub _cells_GetStyle(sender As Object, e As GetStyleEventArgs) Handles _cells.GetStyle
        ' Same forwarding for styles. The row reads nothing from e after raising.
        RaiseEvent GetStyle(sender, e)
    End Sub
#End Region

#Region " IRow implementation "

    ''' <summary>
    ''' Shares the name "C" with the cell elements, but as an attribute of Row it does not clash
    ''' with them.
    ''' </summary>
    <XmlAttribute("C")> _
    Property ClassStyleID As String Implements IRow.ClassStyleID
        Get
            ' Only stored and returned here. A value of Nothing is left out of the XML, so it
            ' reads back as Nothing.
            Return _classStyleID
        End Get
        Set(value As String)
            _classStyleID = value
        End Set
    End Property
    ''' <summary>
    ''' Override current style with the reference row style
    ''' </summary>
    ''' <param name="refRow"></param>
    ''' <remarks></remarks>
    Public Sub ApplyFormat(refRow As IRow) Implements IRow.ApplyFormat
        ' Copies only over the cells both rows have, so l is the smaller count. For example, if
        ' this row has 5 cells and refRow has 3, cells 0 to 2 take refRow's formats and cells 3
        ' and 4 keep theirs. No cells are added, and Text and Formula stay as they are. refRow and
        ' its Cells must not be Nothing.
        Dim l As Integer = Cells.Count
        ' With the counts the other way round, for example 3 cells here and 8 in refRow, l stays 3
        ' and refRow's cells 3 to 7 are ignored.
        If refRow.Cells.Count < Cells.Count Then
            l = refRow.Cells.Count
        End If
        ' With l = 0 the body does not run.
        For i As Integer = 0 To l - 1
            ' Copies NumberFormatId before StyleId, position by position. This method raises no
            ' PropertyChanged of its own, so a bound view learns of the change only through
            ' Refresh or through the cells themselves.
            Cells(i).NumberFormatId = refRow.Cells(i).NumberFormatId
            Cells(i).StyleId = refRow.Cells(i).StyleId
        Next
    End Sub

    ''' <summary>
    ''' Not serialized, so it is lost on a Serialize and Deserialize round trip.
    ''' </summary>
    <XmlIgnore()> _
    Property Instruction As String Implements IRow.Instruction
        Get
            ' Returns whatever was last assigned, or Nothing on a fresh or freshly loaded row.
            Return _instruction
        End Get
        Set(value As String)
            ' Stored as given, with no check and no PropertyChanged.
            _instruction = value
        End Set
    End Property

#End Region

#Region " INotifyPropertyChanged implementation "

    ''' <summary>
    ''' info must be the property name that bindings listen for, for example "Column012".
    ''' </summary>
    Protected Sub OnPropertyChanged(info As String)
        ' The sender is always this row, unlike the forwarded style events. RaiseEvent with no
        ' handler attached does nothing.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub

#End Region

#Region " property changing methods "
    ''' <summary>
    ''' Raises one change per existing cell, from Column001 upward, so bound views reread every
    ''' column. Names past Column105 match no property.
    ''' </summary>
    Public Sub Refresh()
        ' Covers a Cells that was set to Nothing and a row with no cells; neither raises anything.
        If Cells IsNot Nothing AndAlso Cells.Count > 0 Then
            ' Uses Count at the start of the loop, so a row of 3 cells raises Column001, Column002
            ' and Column003, in that order.
            For i As Integer = 0 To Cells.Count - 1
                ' The "000" format sets a minimum of three digits, so position 1000 gives
                ' "Column1000" rather than a three-digit name.
                OnPropertyChanged("Column" & (i + 1).ToString("000"))
            Next
        End If
    End Sub
#End Region

End Class
