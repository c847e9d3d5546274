Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The display texts of the table styles, keyed by enum member name.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module TableStyles

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Renvetro.Data.Fenbetix.Windows.Forms.TableStyles", GetType(TableStyles).Assembly)
                End If
                Return resourceMan
            End Get
        End Property
    End Module
End Namespace
