Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The control's images, read from My/Resources/Resources.resx.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("TorneRel.Windows.Forms.Top30Active.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>The image of the OK button.</summary>
        Friend ReadOnly Property forward() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("forward"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
