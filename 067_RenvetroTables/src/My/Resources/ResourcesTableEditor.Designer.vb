Namespace My.Resources

    '''<summary>
    '''  Toolbar and menu images of the table editor, from ResourcesTableEditor.resx.
    '''</summary>
    Friend Class ResourcesTableEditor

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Renvetro.Tables.ResourcesTableEditor", GetType(ResourcesTableEditor).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared ReadOnly Property Copy() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Copy", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Currency() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Currency", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Cut() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Cut", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Note() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Note", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Paste() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Paste", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Percent() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Percent", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Properties() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Properties", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Redo() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Redo", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Undo() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Undo", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Class
End Namespace
