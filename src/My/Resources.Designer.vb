Option Strict On
Option Explicit On


Namespace My.Resources

    'The project's images. pointleft2.png is a blank placeholder for the missing pointer art; it is
    'embedded in App.exe as a manifest resource.
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Friend ReadOnly Property pointleft2() As Global.System.Drawing.Bitmap
            Get
                Return New Global.System.Drawing.Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("pointleft2.png"))
            End Get
        End Property
    End Module
End Namespace
