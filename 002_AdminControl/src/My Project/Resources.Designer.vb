Option Strict On
Option Explicit On

Namespace My.Resources

    ' The project's images, read from Resources.resx.
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("AdminControl.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property TRFFC14() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TRFFC14", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TRFFC10A() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TRFFC10A", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TRFFC10A1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TRFFC10A1", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TRFFC10C() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TRFFC10C", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property WindowsService() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WindowsService", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Delete() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Download2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Download2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
