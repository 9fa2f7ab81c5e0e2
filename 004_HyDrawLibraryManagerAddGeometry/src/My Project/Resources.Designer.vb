Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("HyDrawLibraryManager_AddGeometry.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property _New() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_New"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Closed_standing_folder_64_32_24_16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Closed_standing_folder_64_32_24_16"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property collapse_16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("collapse_16"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Expand() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Expand"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Open_standing_folder() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Open_standing_folder"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SaveAs() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SaveAs"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
