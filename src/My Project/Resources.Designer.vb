Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The images of My Project/Resources.resx (blank placeholders).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("RENDAVEX.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property MusterSPlan_Schueler() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MusterSPlan_Schueler"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MusterSPlan_Schueler_Stati() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MusterSPlan_Schueler_Stati"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
