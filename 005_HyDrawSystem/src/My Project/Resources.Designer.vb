Namespace My.Resources

    ''' <summary>
    ''' The images of My Project/Resources.resx (embedded as HyDrawSystem.Resources).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("HyDrawSystem.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property DeleteSmall() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DeleteSmall"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Edit_Design_Note_16_n_p() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Edit_Design_Note_16_n_p"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Edit_Port_Operating_Parameter_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Edit_Port_Operating_Parameter_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Fetch_Data_from_Library_161() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Fetch_Data_from_Library_161"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _New() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("New"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Save() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Save"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
