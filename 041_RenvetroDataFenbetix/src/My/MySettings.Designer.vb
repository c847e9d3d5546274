Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "11.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared m_Default As MySettings

        Private Shared gate As Object = New Object()

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Sub New()
        End Sub

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                If m_Default Is Nothing Then
                    SyncLock gate
                        If m_Default Is Nothing Then
                            Dim instance As New MySettings()
                            Global.System.Threading.Thread.MemoryBarrier()
                            m_Default = instance
                        End If
                    End SyncLock
                End If
                Return m_Default
            End Get
        End Property


    End Class
End Namespace
