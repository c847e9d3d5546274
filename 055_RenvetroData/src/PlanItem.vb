''' <summary>
''' Abstract base for plan items that keeps the title, notes, instructions, status and save stamps,
''' and exposes them as XML elements for XmlSerializer. The VB6-prefixed properties and
''' LastModifiedVB6 read older element names. Their getters return Nothing, so the serializer writes
''' no element for them. On reading, their setters turn the old text into PageBreak, IsUserAdded,
''' IsCustomTitle and LastModifiedDateTime. Saving runs UpdateLastSavedProperties before the base
''' Save, which stamps a fresh save ID and time and moves an unstarted item to InProgress. The
''' Title, Notes, Status, LastModifiedBy, LastModifiedDateTime and LastSavedID setters call
''' OnPropertyChanged, while Instructions, IsUserAdded, PageBreak and IsCustomTitle set their fields
''' without it.
''' </summary>
<CLSCompliant(True)> _
Public MustInherit Class PlanItem : Inherits DataItemQualify : Implements ITitle

#Region "Private fields"
    Private _title As String
    Private _notes As TextImagesEmbedded
    Private _lastModifiedDateTime As DateTime
    Private _lastModifiedBy As String
    Private _lastSavedID As String
    Private _pageBreak As Boolean = False
    ''' <summary>
    ''' New items start as NotStarted, which is the one status UpdateLastSavedProperties advances.
    ''' </summary>
    Private _status As PlanItemStatus = PlanItemStatus.NotStarted
    Private _instructions As String
    Private _isUserAdded As Boolean
    Private _isCustomTitle As Boolean
#End Region
    ''' <summary>
    ''' Set directly or from a legacy VB6CustomTitle element; unlike Title, its setter raises no
    ''' change notification.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("IsCustomTitle")> _
    Public Property IsCustomTitle() As Boolean
        Get
            Return _isCustomTitle
        End Get
        Set(ByVal value As Boolean)
            _isCustomTitle = value
        End Set
    End Property

#Region "Public Properties"

#Region "Properties from ITitle interface"

    <System.Xml.Serialization.XmlElement("Title")> _
    Public Property Title() As String Implements ITitle.Title
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
            OnPropertyChanged("Title")
        End Set
    End Property
#End Region

#Region "Notes property"

    <System.Xml.Serialization.XmlElement("Notes")> _
    Public Property Notes() As TextImagesEmbedded
        Get
            Return _notes
        End Get
        Set(ByVal value As TextImagesEmbedded)
            _notes = value
            OnPropertyChanged("Notes")
        End Set
    End Property
#End Region

#Region "PlanItem properties"

    <System.Xml.Serialization.XmlElement("Instructions")> _
    Public Property Instructions() As String
        Get
            Return _instructions
        End Get
        Set(ByVal value As String)
            _instructions = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("IsUserAdded")> _
    Public Property IsUserAdded() As Boolean
        Get
            Return _isUserAdded
        End Get
        Set(ByVal value As Boolean)
            _isUserAdded = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("VB6UserAdded")> _
      Public Property VB6UserAdded() As String
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
            ' The match ignores case, so "True" or "TRUE" give True, and any other text such as
            ' "1" or "yes" gives False.
            Select Case value.ToLower
                Case "true"
                    IsUserAdded = True
                Case Else
                    IsUserAdded = False
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Uses the same text-to-boolean translation as VB6UserAdded, here feeding PageBreak.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("VB6PageBreak")> _
    Public Property VB6PageBreak() As String
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
            Select Case value.ToLower
                Case "true"
                    PageBreak = True
                Case Else
                    PageBreak = False
            End Select
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("VB6CustomTitle")> _
    Public Property VB6CustomTitle() As String
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
            Select Case value.ToLower
                Case "true"
                    IsCustomTitle = True
                Case Else
                    IsCustomTitle = False
            End Select
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("LastModifiedDateTime")> _
    Public Property LastModifiedDateTime() As DateTime
        Get
            Return _lastModifiedDateTime
        End Get
        Set(ByVal value As DateTime)
            _lastModifiedDateTime = value
            OnPropertyChanged("LastModifiedDateTime")
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("Status")> _
    Public Overridable Property Status() As PlanItemStatus
        Get
            Return _status
        End Get
        Set(ByVal value As PlanItemStatus)
            _status = value
            OnPropertyChanged("Status")
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("LastModifiedBy")> _
    Public Property LastModifiedBy() As String
        Get
            Return _lastModifiedBy
        End Get
        Set(ByVal value As String)
            _lastModifiedBy = value
            OnPropertyChanged("LastModifiedBy")
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("LastSavedID")> _
    Public Property LastSavedID() As String
        Get
            Return _lastSavedID
        End Get
        Set(ByVal value As String)
            _lastSavedID = value
            OnPropertyChanged("LastSavedID")
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("PageBreak")> _
    Public Property PageBreak() As Boolean
        Get
            Return _pageBreak
        End Get
        Set(ByVal value As Boolean)
            _pageBreak = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the older "LastModified" element into LastModifiedDateTime, which is separate from the
    ''' "LastModifiedDateTime" element written by the property above.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("LastModified")> _
      Public Property LastModifiedVB6() As String
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
            ' DateTime.Parse uses the current culture; text it cannot parse is ignored and the
            ' previous LastModifiedDateTime stays.
            Try
                LastModifiedDateTime = DateTime.Parse(value)
            Catch
            End Try
        End Set
    End Property
#End Region

#End Region

#Region "Overrides"
    Public Overrides Function ToString() As String
        ' Returns Title as it is, so an item with no title gives Nothing.
        Return Title
    End Function
#End Region

#Region "Public methods"

    Public Sub UpdateLastSavedProperties()
        ' The default Guid text has 32 hex digits and four hyphens, so removing the hyphens leaves
        ' a new 32-character ID on each call.
        LastSavedID = System.Guid.NewGuid.ToString.Replace("-", "")
        ' Local time, not UTC.
        LastModifiedDateTime = Date.Now
        ' Only NotStarted moves forward; InProgress or any other status is left as it is, so
        ' saving never moves a status back.
        If Status = PlanItemStatus.NotStarted Then
            Status = PlanItemStatus.InProgress
        End If
    End Sub

    Public Overloads Overrides Sub Save()
        ' Stamping happens before MyBase.Save, so the base save already sees the new ID, time and
        ' status.
        UpdateLastSavedProperties()
        MyBase.Save()
    End Sub

    Public Overridable Overloads Sub Save(ByVal updateSavedProperties As Boolean)
        ' Passing False saves without touching LastSavedID, LastModifiedDateTime or Status, which
        ' keeps the existing stamps.
        If updateSavedProperties Then
            UpdateLastSavedProperties()
        End If
        MyBase.Save()
    End Sub

#End Region

End Class
