Imports System.ComponentModel

''' <summary>
''' Copies the Source member named by Path to the target member, and again each time Source raises
''' PropertyChanged for Path. With NotifyOnTargetUpdated, a PropertyChanged of the target member
''' is written back to Source. A list target (TargetMember Nothing) gets the value added once.
''' </summary>
<DefaultProperty("Path")> Public Class Binding
    Implements IBinding

    ''' <summary>
    ''' Path names a public field or property of Source. It is looked up by name through
    ''' ReflectionHelper on every read and write-back, so an unknown name throws
    ''' MemberNotFoundException at that moment.
    ''' </summary>
    Public Source As Object
    Public Path As String
    ''' <summary>
    ''' This is read only in Bind, so changing it afterwards neither adds nor removes the write-back
    ''' subscription.
    ''' </summary>
    Public NotifyOnTargetUpdated As Boolean = True

    Private _TargetObject As Object
    Private _TargetMember As System.Reflection.MemberInfo
    ''' <summary>
    ''' Assigning these WithEvents fields is what hooks the two PropertyChanged handlers below.
    ''' </summary>
    Private WithEvents NotifySource As INotifyPropertyChanged
    Private WithEvents NotifyTarget As INotifyPropertyChanged
    ''' <summary>
    ''' True while UpdateTarget writes the target. It keeps the target's own PropertyChanged from
    ''' echoing the same value straight back to Source.
    ''' </summary>
    Private Updating As Boolean

    Public Property TargetObject() As Object Implements IBinding.TargetObject
        Get
            Return _TargetObject
        End Get
        Set(ByVal value As Object)
            _TargetObject = value
        End Set
    End Property

    Public Property TargetMember() As System.Reflection.MemberInfo Implements IBinding.TargetMember
        Get
            Return _TargetMember
        End Get
        Set(ByVal value As System.Reflection.MemberInfo)
            _TargetMember = value
        End Set
    End Property

    Public Sub Bind() Implements IBinding.Bind
        ' A list target takes one snapshot of the value and is never updated again. _TargetObject
        ' must then be an IList, or the cast throws.
        If _TargetMember Is Nothing Then
            CType(_TargetObject, IList).Add(ReflectionHelper.GetValue(Source, Path))
            Return
        End If
        ' The target gets its first value before either subscription exists, so that initial write
        ' cannot trigger a write-back.
        UpdateTarget()
        If TypeOf Source Is INotifyPropertyChanged Then NotifySource = CType(Source, INotifyPropertyChanged)
        If NotifyOnTargetUpdated AndAlso TypeOf _TargetObject Is INotifyPropertyChanged Then
            NotifyTarget = CType(_TargetObject, INotifyPropertyChanged)
        End If
    End Sub

    Private Sub UpdateTarget()
        Updating = True
        ' Finally clears the flag even when the write throws; otherwise later target changes would
        ' never reach Source again.
        Try
            XamlishReader.SetValue(_TargetObject, _TargetMember, ReflectionHelper.GetValue(Source, Path))
        Finally
            Updating = False
        End Try
    End Sub

    Private Sub NotifySource_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Handles NotifySource.PropertyChanged
        ' Only an exact name match counts. A PropertyChanged with an empty or Nothing name is
        ' ignored here.
        If e.PropertyName = Path Then UpdateTarget()
    End Sub

    Private Sub NotifyTarget_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Handles NotifyTarget.PropertyChanged
        ' The Source member is looked up again on each write-back instead of being cached.
        If Not Updating AndAlso e.PropertyName = _TargetMember.Name Then
            XamlishReader.SetValue(Source, ReflectionHelper.GetMemberInfo(Source, Path), ReflectionHelper.GetValue(_TargetObject, _TargetMember))
        End If
    End Sub
End Class
