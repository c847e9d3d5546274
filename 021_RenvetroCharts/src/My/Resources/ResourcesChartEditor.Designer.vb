Namespace My.Resources

    '''<summary>
    '''  Toolbar images of the chart editor, from ResourcesChartEditor.resx.
    '''</summary>
    Friend Class ResourcesChartEditor

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Renvetro.Charts.ResourcesChartEditor", GetType(ResourcesChartEditor).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared ReadOnly Property DataGrid() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DataGrid", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Note() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Note", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Properties() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Properties", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Class
End Namespace
