Option Strict On
Option Explicit On

Namespace My.Resources
    ''' <summary>
    ''' The project's resources, from Resources.resx.
    ''' </summary>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("SelneVel.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' The logo of the About box.
        ''' </summary>
        Friend ReadOnly Property info_p1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("info_p1"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
