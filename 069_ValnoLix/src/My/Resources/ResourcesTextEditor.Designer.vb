Namespace My.Resources

    '''<summary>
    '''  Toolbar and menu images of the HTML editor, from ResourcesTextEditor.resx.
    '''</summary>
    Friend Class ResourcesTextEditor

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ValnoLix.ResourcesTextEditor", GetType(ResourcesTextEditor).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared ReadOnly Property Copy() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Copy", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Cut() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Cut", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Paste() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Paste", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Properties() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Properties", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Note() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Note", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Undo() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Undo", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Redo() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Redo", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Spell() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Spell", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Thesaurus() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Thesaurus", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property InsertImage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InsertImage", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property InsertTable() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InsertTable", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property InsertHyperlink() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InsertHyperlink", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Bold() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Bold", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Italic() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Italic", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property underline() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("underline", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Color() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Color", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property List_Numbered() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("List_Numbered", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property List_Bullets() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("List_Bullets", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Outdent() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Outdent", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Indent() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Indent", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property alignleft() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("alignleft", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property aligncenter() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("aligncenter", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property alignright() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("alignright", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property superscript() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("superscript", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property SymbolHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SymbolHS", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property HTML() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HTML", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Class
End Namespace
