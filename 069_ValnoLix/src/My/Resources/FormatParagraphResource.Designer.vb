Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class FormatParagraphResource
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("FormatParagraphResource", GetType(FormatParagraphResource).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property Center() As String
            Get
                Return ResourceManager.GetString("Center", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DoubleSpacing() As String
            Get
                Return ResourceManager.GetString("DoubleSpacing", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Left() As String
            Get
                Return ResourceManager.GetString("Left", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property OnePointFiveSpacing() As String
            Get
                Return ResourceManager.GetString("OnePointFiveSpacing", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Right() As String
            Get
                Return ResourceManager.GetString("Right", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SingleSpacing() As String
            Get
                Return ResourceManager.GetString("SingleSpacing", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property spacing0pt() As String
            Get
                Return ResourceManager.GetString("spacing0pt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property spacing12pt() As String
            Get
                Return ResourceManager.GetString("spacing12pt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property spacing18pt() As String
            Get
                Return ResourceManager.GetString("spacing18pt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property spacing24pt() As String
            Get
                Return ResourceManager.GetString("spacing24pt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property spacing30pt() As String
            Get
                Return ResourceManager.GetString("spacing30pt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property spacing36pt() As String
            Get
                Return ResourceManager.GetString("spacing36pt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property spacing42pt() As String
            Get
                Return ResourceManager.GetString("spacing42pt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property spacing6pt() As String
            Get
                Return ResourceManager.GetString("spacing6pt", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
