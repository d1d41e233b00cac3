Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The program's images (blank placeholders), read from My/Resources.resx.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("NorreLio.RalsaLix.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Find() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Find", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Save() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Save", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Import() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Import", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Restart() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Restart", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Symbol_Chat_Replies() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Symbol_Chat_Replies", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SMS_Terminal_Splash_2012() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SMS_Terminal_Splash_2012", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SMS_Terminal_help_screen_2012() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SMS_Terminal_help_screen_2012", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SMS_Terminal_FW_Header_2012() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SMS_Terminal_FW_Header_2012", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
