' Collects Win32 message and style constants with P/Invoke declarations for user32 and uxtheme, so
' controls can send messages to their native windows, borrow a window device context and change
' the window's theme. The constants are meant as the Msg, wParam or lParam arguments of the
' SendMessage overloads. A device context taken with GetWindowDC has to be handed back with
' ReleaseDC. IsVistaOrLater reads the running OS version so callers can check it before using
' features that need it.
Imports System.Security
Imports Microsoft.Win32

''' <summary>
''' Tells the runtime to skip its stack-walk permission check on each call into the unmanaged
''' functions declared here.
''' </summary>
<SuppressUnmanagedCodeSecurity()> _
Public Class NativeMethods
    Public Const WM_NCPAINT As Integer = &H85
    Friend Const BS_COMMANDLINK As Integer = 14
    Friend Const BCM_SETNOTE As Integer = 5641
    Friend Const BCM_SETSHIELD As Integer = 5644

#Region " Treeview constants "

    ''' <summary>
    ''' First message of treeview
    ''' </summary>
    Friend Const TV_FIRST As Integer = &H1100

    ''' <summary>
    ''' Set a style (http://msdn.microsoft.com/en-us/library/bb760149(v=VS.85).aspx)
    ''' </summary>
    Friend Const TVM_SETEXTENDEDSTYLE As Integer = TV_FIRST + 44

    ''' <summary>
    ''' Retreive a style (http://msdn.microsoft.com/en-us/library/bb774793(v=VS.85).aspx)
    ''' </summary>
    Friend Const TVM_GETEXTENDEDSTYLE As Integer = TV_FIRST + 45

    ''' <summary>
    ''' Set autoscroll Info
    ''' </summary>
    Friend Const TVM_SETAUTOSCROLLINFO As Integer = TV_FIRST + 59

    ''' <summary>
    ''' Treeview without horizontal scrolling (http://msdn.microsoft.com/en-us/library/bb760016(v=VS.85).aspx)
    ''' </summary>
    Friend Const TVS_NOHSCROLL As Integer = &H8000

    ''' <summary>
    ''' Treeview auto horizontal scroll (http://msdn.microsoft.com/en-us/library/bb760144(v=VS.85).aspx)
    ''' </summary>
    Friend Const TVS_EX_AUTOHSCROLL As Integer = &H20

    ''' <summary>
    ''' Treeview Fade In/Out expandos (http://msdn.microsoft.com/en-us/library/bb760119(v=VS.85).aspx)
    ''' </summary>
    Friend Const TVS_EX_FADEINOUTEXPANDOS As Integer = &H40

#End Region


    Declare Function GetWindowDC Lib "user32.dll" (ByVal hWnd As IntPtr) As IntPtr
    ''' <summary>
    ''' Pairs with GetWindowDC: each device context obtained there must be released here with the
    ''' same window handle.
    ''' </summary>
    Declare Function ReleaseDC Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Integer
    ''' <summary>
    ''' Numeric overload, for messages whose wParam and lParam are plain integers, such as flags or
    ''' style masks.
    ''' </summary>
    <Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=Runtime.InteropServices.CharSet.Unicode)> _
        Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As UInt32, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    End Function
    ''' <summary>
    ''' String overload: CharSet.Unicode marshals lParam as a pointer to a UTF-16 string, which
    ''' suits messages whose lParam points to text.
    ''' </summary>
    <Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=Runtime.InteropServices.CharSet.Unicode)> _
        Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As String) As IntPtr
    End Function
    <Runtime.InteropServices.DllImport("uxtheme.dll", CharSet:=Runtime.InteropServices.CharSet.Unicode)> _
        Friend Shared Function SetWindowTheme(ByVal hWnd As IntPtr, ByVal pszSubAppName As String, ByVal pszSubIdList As String) As Integer
    End Function
    Friend Shared ReadOnly Property IsVistaOrLater() As Boolean
        Get
            ' Uses And rather than AndAlso, so both comparisons are always evaluated; a Win32NT
            ' platform reporting major version 5 gives False and one reporting 6 or higher gives
            ' True.
            Return Environment.OSVersion.Platform = PlatformID.Win32NT And Environment.OSVersion.Version.Major >= 6
        End Get
    End Property
End Class
