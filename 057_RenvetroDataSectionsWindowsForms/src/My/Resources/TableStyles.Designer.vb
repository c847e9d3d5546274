Option Strict On
Option Explicit On


Namespace My.Resources
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")> _
    Friend Class TableStyles
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
            MyBase.New()
        End Sub
        
        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Renvetro.Data.Sections.Windows.Forms.TableStyles", GetType(TableStyles).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property Classic1() As String
            Get
                Return ResourceManager.GetString("Classic1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Classic1HTML() As String
            Get
                Return ResourceManager.GetString("Classic1HTML", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Colorful2() As String
            Get
                Return ResourceManager.GetString("Colorful2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Columns5() As String
            Get
                Return ResourceManager.GetString("Columns5", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Columns5HTML() As String
            Get
                Return ResourceManager.GetString("Columns5HTML", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property List6() As String
            Get
                Return ResourceManager.GetString("List6", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property List6HTML() As String
            Get
                Return ResourceManager.GetString("List6HTML", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Normal() As String
            Get
                Return ResourceManager.GetString("Normal", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NormalHTML() As String
            Get
                Return ResourceManager.GetString("NormalHTML", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Simple1() As String
            Get
                Return ResourceManager.GetString("Simple1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Simple1HTML() As String
            Get
                Return ResourceManager.GetString("Simple1HTML", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Wysiwyg() As String
            Get
                Return ResourceManager.GetString("Wysiwyg", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property WysiwygHTML() As String
            Get
                Return ResourceManager.GetString("WysiwygHTML", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
